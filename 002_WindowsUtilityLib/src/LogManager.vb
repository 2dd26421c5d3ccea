' Records task outcomes for a tool in one table of an Access database opened through the Jet OLE
' DB provider, and reads that table back. The constructor stores the table name, database path and
' optional progress label, then opens one connection that every later call reuses, including calls
' made by subclasses through the protected field. AddToLog looks up the task's message, class and
' function in LogMaster, shows the message on the label or the console, then inserts a row stamped
' with the machine name and time. GetLog, FlushLog and WriteToTextFile read, empty or export that
' same table, and CloseConnection has to be the last call because it drops the connection.
Imports System.Text
Imports System.Data.OleDb
Imports System.Console

Public Class LogManager
    ''''''''''''''''''''''''''''''''''''
    'Declaration Of Variables
    ''''''''''''''''''''''''''''''''''''
    Public Enum StatusFor
        ''' <summary>
        ''' AddToStatus and AddToStatusLog store this as its integer value, so Reseller is 0, Site
        ''' is 1 and User is 2.
        ''' </summary>
        Reseller
        Site
        User
    End Enum

    ''' <summary>
    ''' Target of every insert, read, delete and export, and the prefix of the exported file name;
    ''' the value "Status" switches GetLog and WriteToTextFile to the Status column set.
    ''' </summary>
    Private m_TableName As String
    ''' <summary>
    ''' Used as-is as the Jet data source, and also cut at its last "\Database" to find the tool
    ''' folder for exported logs.
    ''' </summary>
    Private m_DBPath_Name As String
    ''' <summary>
    ''' When Nothing, displayed task messages go to the console instead of a label.
    ''' </summary>
    Private m_lblProgressReport As Label = Nothing
    ''' <summary>
    ''' One connection per instance, opened in the constructor and closed only by CloseConnection;
    ''' protected so subclasses run their commands on it too.
    ''' </summary>
    Protected m_OleDbConn As New System.Data.OleDb.OleDbConnection

    ''' <summary>
    ''' Shared by every manager instance, so an assignment made through any caller changes the text
    ''' seen by all of them.
    ''' </summary>
    Public Shared m_batchFileText As String = "Executing batch file..."
    Public Shared m_batchFileCompletedText As String = "Executing batch file completed."

#Region "Constructor"
    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Constructor for LogManager class
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal tableName As String, ByVal dbPath As String, Optional ByVal lblProgress As Label = Nothing)
        ' The fields are set before ConnectToDatabase runs, because it builds the connection
        ' string from m_DBPath_Name.
        m_TableName = tableName
        m_DBPath_Name = dbPath
        m_lblProgressReport = lblProgress
        ' The connection opens here, so a wrong path or a missing provider makes the constructor
        ' throw.
        ConnectToDatabase()
    End Sub
#End Region

#Region "Property"
    '''''''''''''''''''''''''''''''''''''''''''''''''
    'To set the progress label
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property SetProgressLabel() As Label
        Set(ByVal value As Label)
            ' Can replace or clear the label after construction; setting Nothing sends later task
            ' messages to the console.
            m_lblProgressReport = value
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'To set the progress label value
    'Method name is SetProgressLabelTextForCmdExecution i.e. because the label update 
    'is only for cmd execution.
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public WriteOnly Property SetProgressLabelTextForCmdExecution() As String
        Set(ByVal value As String)
            ' Unlike FormatTaskMessage, this setter drops the text when no label is set instead of
            ' writing it to the console.
            If (IsNothing(m_lblProgressReport) = False) Then
                ' The label is set on its form's thread, also when the tool's work runs on another.
                m_lblProgressReport.Invoke(New System.Windows.Forms.MethodInvoker(Sub() m_lblProgressReport.Text = value))
            End If
        End Set
    End Property

#End Region

#Region "Public Functions"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to add a task to the log
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function AddToLog(ByVal p_TaskId As Integer, Optional ByVal p_TaskStatus As Boolean = True, Optional ByRef p_StackTrace As String = Nothing, _
                             Optional ByVal domainName As String = Nothing, Optional ByVal resellerName As String = Nothing) As Integer
        'Start:-----------------Add To Log

        'Call AddToLogfile 
        ' The stack trace is passed on by value, so the caller's string keeps its line breaks.
        Return AddToLogfile(m_TableName, p_TaskId, p_StackTrace, p_TaskStatus, domainName, resellerName)

        'End:-----------------Add To Log

    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to add status to status table
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function AddToStatus(ByVal strQuery As String) As Integer
        'Start:-----------------Add To Status
        Dim resultRow As Integer
        ' Runs any non-query SQL text on the shared connection and returns the affected row count.
        Dim cmdAddToLog As New OleDbCommand
        Try
            cmdAddToLog.CommandType = Data.CommandType.Text
            cmdAddToLog.CommandText = strQuery
            cmdAddToLog.Connection = m_OleDbConn
            resultRow = cmdAddToLog.ExecuteNonQuery()
            Return resultRow
        Finally
            cmdAddToLog = Nothing
            resultRow = Nothing
        End Try
        'End:-----------------Add To Status
    End Function

    Public Function AddToStatus(ByVal p_ResellerOrSite As StatusFor, ByVal p_TaskName As String, ByVal p_OutputFileName As String, Optional ByVal p_TaskStatus As Boolean = True) As Integer
        'Start:-----------------Add To Status
        Dim resultRow As Integer
        Dim cmdAddToStatus As New OleDbCommand
        Dim strQuery As String

        Try
            ' OleDb binds "?" placeholders by position and ignores the parameter names, so the
            ' AddWithValue calls below must stay in this column order; ResellerOrSiteName is not
            ' part of this insert.
            strQuery = "INSERT INTO Status(ResellerOrSite,Task, Status,OutputFileName)" & _
                        "Values ( ?, ?, ?, ?)"
            cmdAddToStatus.CommandType = Data.CommandType.Text
            cmdAddToStatus.CommandText = strQuery
            ' The enum is stored as its number, for example Site as 1.
            cmdAddToStatus.Parameters.AddWithValue("@ResellerOrSite", CInt(p_ResellerOrSite))
            ' Nothing becomes an empty string so that each placeholder gets a value.
            cmdAddToStatus.Parameters.AddWithValue("@Task", If(p_TaskName, ""))
            cmdAddToStatus.Parameters.AddWithValue("@Status", p_TaskStatus)
            cmdAddToStatus.Parameters.AddWithValue("@OutputFileName", If(p_OutputFileName, ""))
            cmdAddToStatus.Connection = m_OleDbConn
            resultRow = cmdAddToStatus.ExecuteNonQuery()
            Return resultRow
        Finally
            cmdAddToStatus = Nothing
            strQuery = Nothing
            resultRow = Nothing
        End Try
        'End:-----------------Add To Status
    End Function
#End Region

#Region "Private Functions"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to Get Server Name
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetServerName() As String
        ' The name of the computer running the tool, written to the Server column.
        Return Environment.MachineName
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to Connect To Database
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ConnectToDatabase()
        Try
            'Start:-----------------Connect to database
            If m_OleDbConn.State = Data.ConnectionState.Closed Then
                ' Only a closed connection is given a connection string and opened; an open one is
                ' left as it is.
                m_OleDbConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & m_DBPath_Name
                m_OleDbConn.Open()
            End If
            'End--------------------Connect to database
        Finally

        End Try
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality To format Task Message from LogMaster Table
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function FormatTaskMessage(ByVal p_TaskId As Integer, ByRef strClassName As String, ByRef strFunctionName As String, _
                                       Optional ByVal domainName As String = Nothing, Optional ByVal resellerName As String = Nothing) As String
        Dim strTaskMessage As String = ""
        Dim strQuery As String
        Dim cmdGetTaskMessage As OleDbCommand
        Dim dtrGetTaskMessage As OleDbDataReader = Nothing
        Dim isToDisplay As Boolean
        Const TrueVal As Boolean = True

        ' Overwritten by the Task column below; if no LogMaster row matches, reading a field
        ' throws and the exception reaches the caller, so no log row is added.
        strTaskMessage = "test: " & p_TaskId.ToString

        Try    'Start: Format Task Message
            ' The task id is an Integer, so it is concatenated as plain digits.
            strQuery = "Select Task,ClassName,FunctionName,IsResellerNameRequired,IsDomainNameRequired,IsToDisplay from LogMaster Where taskId=" & p_TaskId
            'Creating instance of OleDbCommand class
            cmdGetTaskMessage = New OleDbCommand
            cmdGetTaskMessage.CommandType = Data.CommandType.Text
            cmdGetTaskMessage.CommandText = strQuery
            cmdGetTaskMessage.Connection = Me.m_OleDbConn
            'Executing select query to Get Task Message from LogMaster

            dtrGetTaskMessage = cmdGetTaskMessage.ExecuteReader()

            'Setting Task Message read from LogMaster 
            dtrGetTaskMessage.Read()
            strTaskMessage = dtrGetTaskMessage("Task").ToString
            ' ClassName and FunctionName go back to AddToLogfile through the ByRef arguments.
            strClassName = dtrGetTaskMessage("ClassName").ToString
            strFunctionName = dtrGetTaskMessage("functionName").ToString
            isToDisplay = dtrGetTaskMessage("IsToDisplay")
            'Replacing @domainname with the domain name if required
            If (CType(dtrGetTaskMessage("IsDomainNameRequired"), Boolean) = True) Then
                ' For example, a Task of "Importing @domainname" with domain "example.com" becomes
                ' "Importing example.com"; a Nothing domain removes the placeholder.
                strTaskMessage = strTaskMessage.Replace("@domainname", domainName)
            End If

            'Replacing @resellername with the reseller name if required
            If (CType(dtrGetTaskMessage("IsResellerNameRequired"), Boolean) = True) Then
                strTaskMessage = strTaskMessage.Replace("@resellername", resellerName)
            End If

            dtrGetTaskMessage.Close()

            cmdGetTaskMessage = Nothing
            dtrGetTaskMessage = Nothing
            ' Only tasks marked IsToDisplay in LogMaster are shown; the message is still returned
            ' and logged either way.
            If (isToDisplay = TrueVal) Then
                If (IsNothing(m_lblProgressReport) = True) Then
                    WriteLine(strTaskMessage)
                Else
                    If (IsNothing(m_lblProgressReport) = False) Then
                        m_lblProgressReport.Invoke(New System.Windows.Forms.MethodInvoker(Sub() m_lblProgressReport.Text = strTaskMessage))
                    End If
                End If
            End If
        Finally
            ' Left open only when a field read failed; the shared connection needs it closed.
            If Not IsNothing(dtrGetTaskMessage) Then dtrGetTaskMessage.Close()
        End Try
        ' The message after placeholder substitution, which becomes the Task column of the log
        ' row.
        Return strTaskMessage
        'End: Format Task Message
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to Add TO Log file
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function AddToLogfile(ByVal p_TableName As String, ByVal p_TaskId As Integer, ByVal p_StackTrace As String, ByVal p_TaskStatus As Boolean, _
                                  Optional ByVal domainName As String = Nothing, Optional ByVal resellerName As String = Nothing) As Integer
        Dim resultRow As Integer
        Dim strQuery As String
        Dim strTask As String
        Dim cmdAddToLog As New OleDbCommand
        Dim strClassName As String
        Dim strFunctionName As String

        ' Only CR LF pairs become " ## ", so "a" CR LF "b" is stored as "a ## b"; lone LF or CR
        ' characters stay.
        If Not IsNothing(p_StackTrace) Then
            If Not p_StackTrace.Trim() = "" Then
                p_StackTrace = p_StackTrace.Replace(ControlChars.Cr & ControlChars.Lf, " ## ")
            End If
        End If
        Try
            'Start:-----------------Add To Log

            strTask = FormatTaskMessage(p_TaskId, strClassName, strFunctionName, domainName, resellerName)


            ' Seven placeholders filled by position in the order of the column list.
            strQuery = "INSERT INTO " & p_TableName & "(Server,Task, StartTime, Status,ClassName,FunctionName,StackTrace)" & _
                        "Values ( ?, ?, ?, ?, ?, ?, ?)"

            cmdAddToLog.CommandType = Data.CommandType.Text
            cmdAddToLog.CommandText = strQuery
            cmdAddToLog.Parameters.AddWithValue("@Server", GetServerName())
            cmdAddToLog.Parameters.AddWithValue("@Task", If(strTask, ""))
            ' The current local time, stored as text in the format of the current culture.
            cmdAddToLog.Parameters.AddWithValue("@StartTime", CStr(Now))
            cmdAddToLog.Parameters.AddWithValue("@Status", p_TaskStatus)
            cmdAddToLog.Parameters.AddWithValue("@ClassName", If(strClassName, ""))
            cmdAddToLog.Parameters.AddWithValue("@FunctionName", If(strFunctionName, ""))
            cmdAddToLog.Parameters.AddWithValue("@StackTrace", If(p_StackTrace, ""))
            cmdAddToLog.Connection = m_OleDbConn
            resultRow = cmdAddToLog.ExecuteNonQuery()

            ' The row count from ExecuteNonQuery, which for this single-row INSERT is 1.
            Return resultRow
            'End:-----------------Add To Log
        Finally
            cmdAddToLog = Nothing
            strTask = Nothing
            strQuery = Nothing
            resultRow = Nothing
        End Try

    End Function
#End Region

#Region "Public Functions"
    '''''''''''''''''''''''''''''
    'Purpose : Add functionality to close connection of database
    '''''''''''''''''''''''''''''
    Public Sub CloseConnection()
        Try
            'Start:-----------------Closing Connnection
            If (Not IsNothing(m_OleDbConn)) Then
                ' Closes only an open connection, but the Finally clears the field in every case.
                If (m_OleDbConn.State = Data.ConnectionState.Open) Then
                    m_OleDbConn.Close()

                End If
            End If
            'End--------------------Closing Connnection

        Finally
            ' After this any method that uses the connection fails, so this must be the last call
            ' on the instance.
            m_OleDbConn = Nothing
        End Try


    End Sub

    '''''''''''''''''''''''''''''
    'Purpose : Add functionality to Get Log
    '''''''''''''''''''''''''''''

    Public Function GetLog() As DataSet
        Dim da As OleDbDataAdapter
        Dim strQuery As String
        Dim LogDataset As New DataSet
        Try
            ' The Status table has its own column set; every other table is read with the log
            ' columns.
            If (m_TableName = "Status") Then
                strQuery = "Select AutoId,ResellerOrSite,Task,Status,OutputFileName From Status ORDER BY AutoId"
            Else
                strQuery = "Select AutoId,Server,Task,StartTime,Status From " & m_TableName & " ORDER BY AutoId"
            End If
            da = New OleDbDataAdapter(strQuery, m_OleDbConn)
            ' The DataTable is named after m_TableName and is the only table in the set, which
            ' IfRecordsPresentInLog relies on when it reads Tables(0).
            da.Fill(LogDataset, m_TableName)
            'Return the result set
            Return LogDataset

        Finally
            LogDataset = Nothing
            da = Nothing
        End Try


    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to delete the last run log records
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub FlushLog()

        Dim strQuery As String
        Dim cmdAddToLog As New OleDbCommand
        Try
            cmdAddToLog.CommandType = Data.CommandType.Text
            ' No WHERE clause, so every row of the table is deleted.
            strQuery = "Delete From " & m_TableName
            cmdAddToLog.CommandText = strQuery
            cmdAddToLog.Connection = m_OleDbConn
            'Wait while the connection is executing
            Do While (True)
                'Start:--------------Execute query when connection is not executing
                If m_OleDbConn.State <> Data.ConnectionState.Executing Then
                    ' The loop spins without pausing until the connection is no longer Executing;
                    ' on an idle connection it exits on the first pass.
                    Exit Do
                End If
            Loop
            cmdAddToLog.ExecuteNonQuery()
        Finally
            cmdAddToLog = Nothing
        End Try


    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to create logs in folder Log History
    'at Installation path
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub WriteToTextFile()
        Dim strOutputText As New StringBuilder
        Dim cmdOutputText As New OleDbCommand
        Dim drOutputText As OleDbDataReader
        Dim lngSrNo As Long = 1
        Dim i As Integer
        Dim strQuery As String

        Dim txtWriter As System.IO.StreamWriter
        Try
            'Start:-------------------Write to Text file
            cmdOutputText.CommandType = Data.CommandType.Text

            ' Same split as GetLog, but the log tables also export StackTrace and leave out
            ' AutoId.
            If (m_TableName = "Status") Then
                cmdOutputText.CommandText = "Select ResellerOrSite,Task,Status,OutputFileName From Status ORDER BY AutoId"
            Else
                cmdOutputText.CommandText = "Select Server,StartTime,Status,Task,StackTrace  From " & m_TableName & " ORDER BY AutoId"
            End If

            cmdOutputText.Connection = m_OleDbConn
            drOutputText = cmdOutputText.ExecuteReader()
            ' For an empty table only this header, the table name and "Srno.", is written.
            strOutputText.Append(m_TableName & ControlChars.NewLine & "Srno." & ControlChars.Tab)
            While (drOutputText.Read())

                ' Column names are written once, on the first row; each is followed by two tabs.
                If lngSrNo = 1 Then
                    For i = 0 To drOutputText.FieldCount - 1
                        strOutputText.Append(drOutputText.GetName(i) & ControlChars.Tab & ControlChars.Tab)
                    Next
                End If
                ' Each record starts a new line with its serial number, 1 for the first row, then
                ' tab-separated values.
                strOutputText.Append(ControlChars.NewLine)
                strOutputText.Append(lngSrNo & ControlChars.Tab)

                For i = 0 To drOutputText.FieldCount - 1
                    If (drOutputText.GetName(i) = "Status") Then
                        ' A Status that matches neither "True" nor "False" appends nothing, not
                        ' even a tab.
                        If (drOutputText.GetValue(i) = "True") Then
                            strOutputText.Append("Successful" & ControlChars.Tab)
                        ElseIf (drOutputText.GetValue(i) = "False") Then
                            strOutputText.Append("Failure" & ControlChars.Tab)
                        End If
                    ElseIf (drOutputText.GetName(i) = "ResellerOrSite") Then
                        ' The StatusFor number that AddToStatusLog stores, printed by name.
                        strOutputText.Append(CType(drOutputText.GetValue(i), StatusFor).ToString() & ControlChars.Tab)
                    Else
                        strOutputText.Append(drOutputText.GetValue(i) & ControlChars.Tab)
                    End If

                Next
                lngSrNo = lngSrNo + 1
            End While
            Dim path As String = GetLogFileName()
            ' The file goes to the "Log History" folder under the tool folder; File.CreateText
            ' throws if that folder does not exist and overwrites a file of the same name.
            txtWriter = System.IO.File.CreateText(GetToolPath() & "Log History\" & path)
            txtWriter.Write(strOutputText)
            txtWriter.Flush()
            txtWriter.Close()

            'End:-----------------Write to text file
        Finally
            cmdOutputText = Nothing
            If drOutputText IsNot Nothing Then drOutputText.Close()
            drOutputText = Nothing

            strOutputText = Nothing

            txtWriter = Nothing
        End Try



    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Modification Purpose : Change the log file name in Log History
    'Purpose : Add functionality to get Log File Name
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function GetLogFileName() As String
        Dim strLogFileName As String
        Dim intMonth As Integer
        Dim intDay As Integer
        Dim intHr As Integer
        Dim intMin As Integer

        ' The name is the table name, an underscore, the year, two-digit month and day, an
        ' underscore and two-digit hour and minute, so month 3, day 5 at 9:07 gives "0305_0907"
        ' after the year.
        strLogFileName = m_TableName & "_" & Year(Now())

        intMonth = Month(Now())
        ' Values under 10 get a leading "0" to keep two digits; two exports within the same minute
        ' get the same name.
        If (intMonth < 10) Then
            strLogFileName = strLogFileName & "0" & intMonth.ToString()
        Else
            strLogFileName = strLogFileName & intMonth.ToString()
        End If

        intDay = Day(Now())
        If (intDay < 10) Then
            strLogFileName = strLogFileName & "0" & intDay.ToString()
        Else
            strLogFileName = strLogFileName & intDay.ToString()
        End If

        strLogFileName = strLogFileName & "_"

        intHr = Hour(TimeOfDay)
        If (intHr < 10) Then
            strLogFileName = strLogFileName & "0" & intHr.ToString()
        Else
            strLogFileName = strLogFileName & intHr.ToString()
        End If

        intMin = Minute(TimeOfDay)
        If (intMin < 10) Then
            strLogFileName = strLogFileName & "0" & intMin.ToString()
        Else
            strLogFileName = strLogFileName & intMin.ToString()
        End If
        strLogFileName = strLogFileName & ".txt"

        Return strLogFileName
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to get Tool Path
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Function GetToolPath() As String
        Dim strToolPath As String

        ' For a path such as "C:\Tool\Database\Log.mdb" this gives "C:\Tool"; a path without
        ' "\Database" makes Substring throw ArgumentOutOfRangeException.
        strToolPath = m_DBPath_Name.Substring(0, m_DBPath_Name.LastIndexOf("\Database"))

        strToolPath = strToolPath & "\"

        Return strToolPath
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Add functionality to check, Is any Records present in log
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function IfRecordsPresentInLog() As Boolean
        ' Runs the full GetLog query and counts the rows it returns.
        If (Me.GetLog().Tables(0).Rows.Count = 0) Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region


End Class
