' Stand-in for System.Data.OleDb, which Mono does not implement. Only the members the kit calls.
' A Jet data source (.mdb) is an SQLite file opened through Mono.Data.Sqlite; an Excel data
' source ("Extended Properties=Excel ...") is read with ExcelDataReader, each sheet [Name$] a
' table whose first row holds the column names.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Private m_state As ConnectionState = ConnectionState.Closed
        Friend m_sqlite As SqliteConnection
        Friend m_workbook As DataSet

        Public Property ConnectionString As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return m_state
            End Get
        End Property

        Public Sub Open()
            Dim dataSource As String = Regex.Match(ConnectionString, "data source\s*=\s*([^;]+)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            dataSource = dataSource.Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(dataSource) Then Throw New OleDbException("Could not find file '" & dataSource & "'.")
            If ConnectionString.IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                m_workbook = ReadWorkbook(dataSource)
            Else
                m_sqlite = New SqliteConnection("Data Source=" & dataSource)
                m_sqlite.Open()
            End If
            m_state = ConnectionState.Open
        End Sub

        Public Sub Close()
            If m_sqlite IsNot Nothing Then m_sqlite.Close()
            m_sqlite = Nothing
            m_workbook = Nothing
            m_state = ConnectionState.Closed
        End Sub

        Private Shared Function ReadWorkbook(ByVal fileName As String) As DataSet
            Dim workbook As New DataSet()
            Using stream As FileStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As DataTable = workbook.Tables.Add(reader.Name)
                        While reader.Read()
                            ' The first row always gives the column names, and every column is of
                            ' type String. The Jet Excel provider takes column names from the
                            ' first row only under HDR=Yes, its default, and guesses column types
                            ' from the data; HDR in the connection string is not read here.
                            If sheet.Columns.Count = 0 Then
                                For i As Integer = 0 To reader.FieldCount - 1
                                    sheet.Columns.Add(Convert.ToString(reader.GetValue(i)))
                                Next
                            Else
                                Dim row As DataRow = sheet.NewRow()
                                For i As Integer = 0 To sheet.Columns.Count - 1
                                    row(i) = If(reader.GetValue(i), DBNull.Value)
                                Next
                                sheet.Rows.Add(row)
                            End If
                        End While
                    Loop While reader.NextResult()
                End Using
            End Using
            Return workbook
        End Function

        ' Jet SQL to SQLite: the Yes/No literals are 1/0.
        Friend Shared Function ToSqlite(ByVal jetSql As String) As String
            Return Regex.Replace(Regex.Replace(jetSql, "=\s*Yes\b", "= 1", RegexOptions.IgnoreCase), "=\s*No\b", "= 0", RegexOptions.IgnoreCase)
        End Function

        ' "Select A, B from [Sheet$]" on the workbook.
        Friend Function SelectFromSheet(ByVal query As String) As DataTable
            ' Only the column list and the sheet name are read. Text after the closing bracket,
            ' such as a WHERE or ORDER BY clause, is not applied, where the Jet provider would
            ' filter and sort.
            Dim parts As Match = Regex.Match(query, "^\s*select\s+(.+?)\s+from\s+\[(.+?)\$\]", RegexOptions.IgnoreCase)
            If Not parts.Success OrElse Not m_workbook.Tables.Contains(parts.Groups(2).Value) Then
                Throw New OleDbException("The Microsoft Jet database engine could not find the object '" & query & "'.")
            End If
            Dim columns As String() = Array.ConvertAll(parts.Groups(1).Value.Split(","c), Function(c) c.Trim())
            Return New DataView(m_workbook.Tables(parts.Groups(2).Value)).ToTable(False, columns)
        End Function
    End Class

    Public Class OleDbException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly m_values As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            m_values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        ''' <summary>
        ''' CommandType is not read, so every command runs as SQL text. The command also needs the
        ''' SQLite connection, which an Excel connection does not have, whereas OleDb runs such a
        ''' command against the sheets.
        ''' </summary>
        Friend Function ToSqlite() As SqliteCommand
            Dim command As New SqliteCommand(OleDbConnection.ToSqlite(CommandText), Connection.m_sqlite)
            For Each value As Object In Parameters.m_values
                command.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using command As SqliteCommand = ToSqlite()
                Return command.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ToSqlite().ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly m_reader As IDataReader

        Friend Sub New(ByVal reader As IDataReader)
            m_reader = reader
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return m_reader(name)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return m_reader.FieldCount
            End Get
        End Property

        Public Function Read() As Boolean
            Return m_reader.Read()
        End Function

        Public Function GetName(ByVal i As Integer) As String
            Return m_reader.GetName(i)
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            Return m_reader.GetValue(i)
        End Function

        Public Sub Close()
            m_reader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly m_command As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal connection As OleDbConnection)
            m_command = New OleDbCommand(selectCommandText) With {.Connection = connection}
        End Sub

        ' Opens a closed connection for the fill and closes it again, as the OleDb adapter does.
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim connection As OleDbConnection = m_command.Connection
            Dim wasClosed As Boolean = connection.State = ConnectionState.Closed
            If wasClosed Then connection.Open()
            Try
                Dim table As DataTable
                If connection.m_workbook IsNot Nothing Then
                    table = connection.SelectFromSheet(m_command.CommandText)
                Else
                    table = New DataTable()
                    Using reader As IDataReader = m_command.ToSqlite().ExecuteReader()
                        table.Load(reader)
                    End Using
                End If
                table.TableName = srcTable
                dataSet.Merge(table)
                Return table.Rows.Count
            Finally
                If wasClosed Then connection.Close()
            End Try
        End Function
    End Class

End Namespace
