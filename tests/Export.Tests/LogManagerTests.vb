Imports System.IO
Imports Mono.Data.Sqlite
Imports WindowsUtilityLib
Imports Xunit

Public Class LogManagerTests

    ' A copy of the built kit's database (without the rows of earlier runs) in a kit folder of its own,
    ' with LogMaster rows for the test.
    Private Shared Function NewLogDatabase() As String
        ' A GUID folder per call keeps each test's database and log history apart.
        Dim toolPath As String = Path.Combine(Path.GetTempPath(), "minonex-log-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(toolPath, "Database"))
        Directory.CreateDirectory(Path.Combine(toolPath, "Log History"))
        Dim database As String = Path.Combine(toolPath, "Database", "MigrationLog.mdb")
        File.Copy(Path.Combine(Kit.KitPath, "Database", "MigrationLog.mdb"), database)
        Using connection As New SqliteConnection("Data Source=" & database)
            connection.Open()
            ' Empties ExportLog so only this test's rows count, and adds two LogMaster tasks, the
            ' first with a @domainname placeholder and the second without.
            Using command As New SqliteCommand("DELETE FROM ExportLog; INSERT INTO LogMaster VALUES (90001, 'Exporting site @domainname', 'SiteExportManager', 'ExportSite', 0, 1, 0), (90002, 'Export completed', 'ServerExportManager', 'Export', 0, 0, 0)", connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        ' Returned with backslashes; the test later finds the kit folder by cutting this string at
        ' \Database.
        Return toolPath & "\Database\MigrationLog.mdb"
    End Function

    <Fact>
    Public Sub ExportLogWritesRowsAndTheLogHistoryText()
        Dim database As String = NewLogDatabase()
        Dim log As New ExportLogManager(database)
        ' The domain argument replaces @domainname, giving the Task text checked below.
        log.AddToLog(90001, True, Nothing, "site1.com")
        ' The second row fails and carries a two-line stack text.
        log.AddToLog(90002, False, "at Export" & vbCrLf & "at Main")

        Dim rows As DataTable = log.GetLog().Tables(0)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("Exporting site site1.com", rows.Rows(0)("Task"))
        Assert.Equal(True, rows.Rows(0)("Status"))
        Assert.True(log.IfRecordsPresentInLog())

        log.WriteToTextFile()
        log.CloseConnection()
        ' Cuts the returned path at \Database to reach the kit folder's Log History.
        Dim logHistory As String = Path.Combine(database.Substring(0, database.LastIndexOf("\Database")), "Log History")
        Dim text As String = File.ReadAllText(Directory.GetFiles(logHistory, "ExportLog_*.txt").Single())
        Assert.Contains("Exporting site site1.com", text)
        Assert.Contains("Successful", text)
        Assert.Contains("Failure", text)
        ' In the text file the stack's line break is written as " ## ".
        Assert.Contains("at Export ## at Main", text)
    End Sub

End Class
