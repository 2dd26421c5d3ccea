Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Mono.Data.Sqlite
Imports Xunit

Public Class ExportWizardTests

    ' E4: a whole-server export started from GalneRen's wizard, through the forms' own handlers, on
    ' the sample appliance. The forms find their kit from the running executable
    ' (Utility.GetToolPathForUI), so this test runs itself (Main below) from a copy of the kit's bin
    ' folder, as GalneRen.exe runs, with the appliance's filled workbook and a remembered temporary
    ' folder in the copy.
    <Fact>
    Public Sub ExportAllFromTheWizard()
        Dim appliance As String = Kit.UseAppliance("source36")
        Dim scratch As String = Path.Combine(Path.GetDirectoryName(appliance), "gui-export")
        Dim toolPath As String = CopyKitWithThisTest(scratch)
        ' A folder name with a character that XML escapes.
        Dim tempFolder As String = Path.Combine(scratch, "R&D")
        Directory.CreateDirectory(tempFolder)
        File.Copy(Path.Combine(appliance, "Minonex_Data.xls"), Path.Combine(toolPath, "ExcelTemplates", "Minonex_Data.xls"), True)
        Dim paths As New XmlDocument
        paths.Load(Path.Combine(toolPath, "XMLTemplates", "MinonexPath.xml"))
        paths.DocumentElement.SelectSingleNode("ExportPath/SourcePath").InnerText = tempFolder
        paths.Save(Path.Combine(toolPath, "XMLTemplates", "MinonexPath.xml"))

        Dim run = Kit.Run("mono", """" & Path.Combine(toolPath, "bin", "Export.Tests.exe") & """", Path.Combine(toolPath, "bin"))

        Assert.Contains("Export completed. Please check the status in the Log File.", run.Output)
        ' Next closed the wizard, so the program ends with its last screen.
        Assert.Contains("Wizard open: False", run.Output)
        Dim export36 As String = Path.Combine(tempFolder, "Export36")
        Assert.True(File.Exists(Path.Combine(export36, "Appliance", "Sites", "alpha.com", "info.xml")), run.Output)
        Assert.True(File.Exists(Path.Combine(export36, "Resellers", "acme", "Sites", "gamma.org", "info.xml")), run.Output)
        Assert.Single(Directory.GetFiles(Path.Combine(export36, "Password"), "Password*.txt"))
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(toolPath, "Database", "MigrationLog.mdb"))
            connection.Open()
            Dim last As Object = New SqliteCommand("SELECT Task FROM ExportLog ORDER BY AutoId DESC LIMIT 1", connection).ExecuteScalar()
            Assert.Equal("Export completed", last)
        End Using
    End Sub

    ' The site selection on an appliance without sites has no page to move to.
    <Fact>
    Public Sub SiteSelectionWithoutSites()
        Dim appliance As String = Kit.UseAppliance("source36")
        Dim scratch As String = Path.Combine(Path.GetDirectoryName(appliance), "gui-nosites")
        Dim toolPath As String = CopyKitWithThisTest(scratch)
        Dim registry As String = Path.Combine(scratch, "registry")
        Kit.CopyFolder(Path.Combine(appliance, "registry"), registry)
        For Each site As String In Directory.GetDirectories(Path.Combine(registry, "LocalMachine/software/minonex/webppliance/domains"))
            Directory.Delete(site, True)
        Next
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry)
        Try
            Dim run = Kit.Run("mono", """" & Path.Combine(toolPath, "bin", "Export.Tests.exe") & """ sites", Path.Combine(toolPath, "bin"))
            Assert.Contains("Next page: False, last page: False", run.Output)
        Finally
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(appliance, "registry"))
        End Try
    End Sub

    ' A copy of the kit with this test assembly in its bin, to run as the GUI process (Main).
    Private Shared Function CopyKitWithThisTest(ByVal scratch As String) As String
        Dim toolPath As String = Path.Combine(scratch, "kit")
        Kit.CopyFolder(Kit.KitPath, toolPath)
        File.Copy(GetType(ExportWizardTests).Assembly.Location, Path.Combine(toolPath, "bin", "Export.Tests.exe"))
        Return toolPath
    End Function

    ' The GUI process of the test: opens the wizard, clicks Next with Export All chosen, clicks
    ' Export on the export screen (its temporary folder comes from MinonexPath.xml), closes each
    ' message box as a user presses OK, and clicks Close once the export has finished. With an
    ' argument it chooses Selected Sites instead and tells which page buttons the site selection
    ' offers.
    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        ' The export runs on a thread of its own: the form's controls are its thread's alone.
        Control.CheckForIllegalCrossThreadCalls = True
        Dim wizard As New GalneRen.frmExportWizard
        Dim exportForm As GalneRen.frmExportUtility = Nothing
        Dim started As Date = Now
        Dim ticker As New Timer With {.Interval = 200}
        AddHandler wizard.Shown, Sub()
                                     ticker.Start()
                                     CType(wizard.Controls.Find("optExportSelectedSites", True)(0), RadioButton).Checked = (args.Length > 0)
                                     CType(wizard.Controls.Find("cmdNext", True)(0), Button).PerformClick()
                                 End Sub
        AddHandler ticker.Tick, Sub()
                                    Dim selection As Form = Application.OpenForms.OfType(Of GalneRen.frmSelection)().FirstOrDefault()
                                    If selection IsNot Nothing Then
                                        Console.WriteLine("Next page: " & selection.Controls.Find("cmdGridNext", True)(0).Enabled & ", last page: " & selection.Controls.Find("cmdGridLast", True)(0).Enabled)
                                        End
                                    End If
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot wizard AndAlso TypeOf f IsNot GalneRen.frmExportUtility).ToList()
                                        box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                                    Next
                                    If exportForm Is Nothing Then
                                        exportForm = Application.OpenForms.OfType(Of GalneRen.frmExportUtility)().FirstOrDefault()
                                        ' Clicked after this tick, so that later ticks close the click's message boxes.
                                        If exportForm IsNot Nothing Then exportForm.BeginInvoke(New MethodInvoker(AddressOf CType(exportForm.Controls.Find("cmdExport", True)(0), Button).PerformClick))
                                        Return
                                    End If
                                    Dim progress As String = exportForm.Controls.Find("lblProgressMessage", True)(0).Text
                                    If progress.StartsWith("Export completed") AndAlso exportForm.Controls.Find("cmdExport", True)(0).Enabled Then
                                        Console.WriteLine(progress)
                                        Console.WriteLine("Wizard open: " & Application.OpenForms.Cast(Of Form)().Contains(wizard))
                                        ticker.Stop()
                                        CType(exportForm.Controls.Find("cmdCancel", True)(0), Button).PerformClick()
                                    ElseIf progress.StartsWith("Export failed") OrElse Now > started.AddMinutes(2) Then
                                        Console.WriteLine("Stopped at: " & progress)
                                        End
                                    End If
                                End Sub
        wizard.Show()
        Application.Run()
    End Sub

End Class
