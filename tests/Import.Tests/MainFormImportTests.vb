Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports Xunit

Public Class MainFormImportTests

    ' I3: the import started from BraraTor's main form, through its own handlers, on the sample
    ' Export36. The form finds its kit from the running executable (Utility.GetToolPathForUI), so
    ' this test runs itself (Main below) from a copy of the kit's bin folder, as BraraTor.exe runs.
    <Fact>
    Public Sub ImportFromTheMainForm()
        Dim scratch As String = Path.Combine(Path.GetDirectoryName(Kit.UseAppliance("target102")), "gui")
        Dim toolPath As String = Path.Combine(scratch, "kit")
        Kit.CopyFolder(Kit.KitPath, toolPath)
        File.Copy(GetType(MainFormImportTests).Assembly.Location, Path.Combine(toolPath, "bin", "Import.Tests.exe"))
        Kit.CopyFolder(Path.Combine(Kit.RepoRoot, "tests", "Import.Tests", "Export36"), Path.Combine(scratch, "Export36"))

        Dim run = Kit.Run("mono", """" & Path.Combine(toolPath, "bin", "Import.Tests.exe") & """ """ & scratch & """ Target-102", Path.Combine(toolPath, "bin"))

        Assert.Contains("Import completed. Please check the status in status log.", run.Output)
        Assert.Contains("Log History answered without its folder", run.Output)
        Assert.True(File.Exists(Path.Combine(scratch, "Export36", "Command", "Import.bat")), run.Output)
        Dim rows As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(toolPath, "Database", "MigrationLog.mdb"))
            connection.Open()
            Using reader = New SqliteCommand("SELECT ResellerOrSite, ResellerOrSiteName FROM Status ORDER BY ResellerOrSite, ResellerOrSiteName", connection).ExecuteReader()
                While reader.Read()
                    rows.Add(reader.GetInt64(0) & " " & reader.GetString(1))
                End While
            End Using
        End Using
        Assert.Equal({"0 acme.example", "1 alpha.com", "1 gamma.org", "2 info@alpha", "2 sales@alpha"}, rows)
    End Sub

    ' The GUI process of the test: opens the main form, fills in the import folder (args(0)) and
    ' the appliance admin (args(1)), clicks Import, closes each message box as a user presses
    ' OK, and once the import has finished and the form is ready again, clicks Log History with
    ' the kit's Log History folder gone and closes the form after its message.
    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        ' The import runs on a thread of its own: the form's controls are its thread's alone.
        Control.CheckForIllegalCrossThreadCalls = True
        Dim form As New BraraTor.frmImportUtility
        Dim started As Date = Now
        Dim boxesClosed As Integer
        Dim historyClickedAt As Integer = -1
        Dim ticker As New Timer With {.Interval = 200}
        AddHandler form.Shown, Sub()
                                   ticker.Start()
                                   form.Controls.Find("txtImportFolder", True)(0).Text = args(0)
                                   form.Controls.Find("txtUserId", True)(0).Text = "Administrator"
                                   form.Controls.Find("txtPwd", True)(0).Text = args(1)
                                   CType(form.Controls.Find("cmdImport", True)(0), Button).PerformClick()
                               End Sub
        AddHandler ticker.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                                        boxesClosed += 1
                                    Next
                                    Dim progress As String = form.Controls.Find("lblProgressMessage", True)(0).Text
                                    If Now > started.AddMinutes(2) Then
                                        Console.WriteLine(progress)
                                        ticker.Stop()
                                        form.Close()
                                    ElseIf historyClickedAt < 0 AndAlso progress.StartsWith("Import completed") AndAlso form.Controls.Find("cmdImport", True)(0).Enabled Then
                                        Console.WriteLine(progress)
                                        Directory.Delete(Path.Combine(WindowsUtilityLib.Utility.GetToolPathForUI(), "Log History"), True)
                                        historyClickedAt = boxesClosed
                                        form.BeginInvoke(New MethodInvoker(AddressOf CType(form.Controls.Find("cmdLogHistory", True)(0), Button).PerformClick))
                                    ElseIf historyClickedAt >= 0 AndAlso boxesClosed > historyClickedAt AndAlso Application.OpenForms.Count = 1 Then
                                        Console.WriteLine("Log History answered without its folder")
                                        ticker.Stop()
                                        form.Close()
                                    End If
                                End Sub
        Application.Run(form)
    End Sub

End Class
