' Stand-in for System.Data.SqlClient on the target appliance's SQL Server, which cannot be had here.
' Each Initial Catalog is an SQLite file <catalog>.db in the folder named by the environment
' setting MINONEX_CONFIGDB, opened through Mono.Data.Sqlite; the Data Source and the Windows
' authentication of the connection string are taken as this machine. Compiled into
' ImportBusinessLib, where these types win over the framework's. Only the members the kit calls.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Friend m_sqlite As SqliteConnection

        Public Property ConnectionString As String

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If m_sqlite Is Nothing Then Return ConnectionState.Closed
                Return m_sqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim catalog As String = Regex.Match(ConnectionString, "Initial Catalog\s*=\s*'?([^';]+)'?", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            Dim database As String = Path.Combine(If(Environment.GetEnvironmentVariable("MINONEX_CONFIGDB"), ""), catalog & ".db")
            If catalog = "" OrElse Not File.Exists(database) Then
                Throw New InvalidOperationException("Cannot open database """ & catalog & """ requested by the login. The login failed.")
            End If
            m_sqlite = New SqliteConnection("Data Source=" & database & ";Read Only=True")
            m_sqlite.Open()
        End Sub

        Public Sub Close()
            If m_sqlite IsNot Nothing Then m_sqlite.Close()
            m_sqlite = Nothing
        End Sub
    End Class

    Public Class SqlCommand
        Public Property CommandText As String
        Public Property Connection As SqlConnection

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        ' The first column of the first row, Nothing when there is no row.
        Public Function ExecuteScalar() As Object
            Using command As New SqliteCommand(CommandText, Connection.m_sqlite)
                Dim value As Object = command.ExecuteScalar()
                If value Is DBNull.Value Then Return Nothing
                Return value
            End Using
        End Function
    End Class

End Namespace
