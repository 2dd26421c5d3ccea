' Test helper: finds the built kit, sets up one sample appliance for this test process (the
' same stubs/env.sh that the README's start commands source), and runs the kit's consoles as a
' user does, from <kit>/bin.
Imports System.IO

Public Module Kit

    Public ReadOnly RepoRoot As String = FindRepoRoot()
    Public ReadOnly KitPath As String = Path.Combine(RepoRoot, "kit")
    Public ReadOnly BinPath As String = Path.Combine(KitPath, "bin")
    Private m_appliance As String

    Private Function FindRepoRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(folder, "MigrationKit.slnx"))
            folder = Path.GetDirectoryName(folder)
        Loop
        Return folder
    End Function

    ' Copies stubs/<appliance> to a fresh scratch folder and takes the environment env.sh exports.
    ' A process can only be one appliance: Mono reads its registry path once.
    Public Function UseAppliance(ByVal appliance As String) As String
        If m_appliance IsNot Nothing AndAlso m_appliance <> appliance Then Throw New InvalidOperationException("This process is " & m_appliance)
        m_appliance = appliance
        Dim scratch As String = Path.Combine(Path.GetTempPath(), "minonex-tests-" & Process.GetCurrentProcess().Id, appliance)
        Dim output As String = Run("bash", "-c "". ""$0"" ""$1"" ""$2"" && env -0"" stubs/env.sh " & appliance & " """ & scratch & """", RepoRoot).Output
        For Each pair As String In output.Split(ControlChars.NullChar)
            Dim cut As Integer = pair.IndexOf("="c)
            If cut > 0 Then Environment.SetEnvironmentVariable(pair.Substring(0, cut), pair.Substring(cut + 1))
        Next
        Return scratch
    End Function

    Public Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each file As String In Directory.GetFiles(source)
            IO.File.Copy(file, Path.Combine(target, Path.GetFileName(file)))
        Next
        For Each folder As String In Directory.GetDirectories(source)
            CopyFolder(folder, Path.Combine(target, Path.GetFileName(folder)))
        Next
    End Sub

    Public Function Run(ByVal fileName As String, ByVal arguments As String, ByVal workingFolder As String, Optional ByVal input As String = Nothing) As (ExitCode As Integer, Output As String)
        Dim start As New ProcessStartInfo(fileName, arguments) With {
            .WorkingDirectory = workingFolder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True, .RedirectStandardInput = True}
        Using proc As Process = Process.Start(start)
            Dim errors = proc.StandardError.ReadToEndAsync()
            If input IsNot Nothing Then proc.StandardInput.Write(input)
            proc.StandardInput.Close()
            Dim output As String = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Return (proc.ExitCode, output & errors.Result)
        End Using
    End Function

    ' Runs a console of the kit from <kit>/bin under Mono, as the README starts it.
    Public Function RunConsole(ByVal exeName As String, ByVal arguments As String, Optional ByVal input As String = Nothing) As (ExitCode As Integer, Output As String)
        Return Run("mono", """" & Path.Combine(BinPath, exeName) & """ " & arguments, BinPath, input)
    End Function

End Module
