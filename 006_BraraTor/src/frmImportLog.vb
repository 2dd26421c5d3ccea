' Shows the rows of one log table in a list view dialog. The caller picks the table through the
' TableName enum, and the constructor turns it into a string that the load handler, the column
' setup and the click handler all test. On load, a log manager built on the application's database
' path returns a DataSet. SetListView then creates one column per data column, and FillListView
' adds one item per row, so the data column order matches the subitem order. For the Status table,
' clicking a failed row opens the path in its fifth column in Notepad.
Option Explicit On

Imports WindowsUtilityLib
Public Class frmImportLog

    'Declare variables
    Private sTableName As String
    Enum TableName
        ImportLog
        ExportLog
        Status
    End Enum


#Region " Create/Dispose Form "

    'Class Constructor
    Sub New(ByVal p_TableName As frmImportLog.TableName)

        MyBase.new()
        ' The name is stored before InitializeComponent, so it is already set when Load fires.
        sTableName = getTableName(p_TableName)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Maps each enum member to the string of the same name; any value outside the three members
    ''' falls through, returns Nothing and matches none of the later string tests.
    ''' </summary>
    Function getTableName(ByVal p_TableName As frmImportLog.TableName) As String

        If p_TableName = frmImportLog.TableName.Status Then
            Return "Status"
        ElseIf p_TableName = frmImportLog.TableName.ExportLog Then
            Return "ExportLog"
        ElseIf p_TableName = frmImportLog.TableName.ImportLog Then
            Return "ImportLog"
        End If

    End Function

    Private Sub frmImportLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsStautsLog As DataSet

        lblHead.Text = "Log Details For " & sTableName & " (Last Import Operation)"

        Dim sDatabaseFilePath As String

        sDatabaseFilePath = frmImportUtility.applicationPath & frmImportUtility.DATABASERELATIVEPATH

        ' Only ImportLog and Status load data; for ExportLog neither branch runs, so the list gets
        ' no columns or rows and only the heading changes.
        If sTableName = "ImportLog" Then

            Dim objLogManager As ImportLogManager

            objLogManager = New ImportLogManager(sDatabaseFilePath, Nothing)

            SetListView(lvwLog, objLogManager.GetLog)
            FillListView(lvwLog, objLogManager.GetLog)
        ElseIf sTableName = "Status" Then

            Dim objStatusLogManager As StatusLogManager

            objStatusLogManager = New StatusLogManager(sDatabaseFilePath, Nothing)
            dsStautsLog = objStatusLogManager.GetLog()
            ' One DataSet feeds both steps, so the headers and the cells come from the same read.
            SetListView(lvwLog, dsStautsLog)
            FillListView(lvwLog, dsStautsLog)

        End If

    End Sub

    ''' <summary>
    ''' Adds one column per column of the first table, in the same order and without skipping any,
    ''' so subitem positions here, in FillListView and in the click handler stay aligned. Known
    ''' names get their own headers and fixed widths, and Task and Status are wider for the Status
    ''' table; any other name keeps its own text at width 150.
    ''' </summary>
    Private Sub SetListView(ByVal p_LvwLog As ListView, ByVal p_DsLog As DataSet)

        Dim iColNum As Integer

        With p_DsLog

            For iColNum = 0 To .Tables(0).Columns.Count - 1

                If .Tables(0).Columns(iColNum).ColumnName = "AutoId" Then
                    p_LvwLog.Columns.Add("Sr. No.", 50, HorizontalAlignment.Left)
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "Task" Then
                    If sTableName = "Status" Then
                        p_LvwLog.Columns.Add("Task Description", 375, HorizontalAlignment.Left)
                    Else
                        p_LvwLog.Columns.Add("Task Description", 355, HorizontalAlignment.Left)
                    End If
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "StartTime" Then
                    p_LvwLog.Columns.Add("Start Time", 140, HorizontalAlignment.Left)
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "Server" Then
                    ' Width 0 hides Server but keeps its slot, so later columns do not shift;
                    ' OutputFileName below is hidden the same way.
                    p_LvwLog.Columns.Add(.Tables(0).Columns(iColNum).ColumnName, 0, HorizontalAlignment.Left)
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "ResellerOrSite" Then
                    p_LvwLog.Columns.Add("Reseller or Site", 120, HorizontalAlignment.Left)
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "Status" Then
                    If sTableName = "Status" Then
                        p_LvwLog.Columns.Add(.Tables(0).Columns(iColNum).ColumnName, 80, HorizontalAlignment.Left)
                    Else
                        p_LvwLog.Columns.Add(.Tables(0).Columns(iColNum).ColumnName, 65, HorizontalAlignment.Left)
                    End If
                ElseIf .Tables(0).Columns(iColNum).ColumnName = "OutputFileName" Then
                    p_LvwLog.Columns.Add(.Tables(0).Columns(iColNum).ColumnName, 0, HorizontalAlignment.Left)
                Else
                    p_LvwLog.Columns.Add(.Tables(0).Columns(iColNum).ColumnName, 150, HorizontalAlignment.Left)
                End If

            Next

        End With

    End Sub

    Private Sub FillListView(ByVal p_LvwLog As ListView, ByVal p_DsLog As DataSet)

        Dim iColNumber As Integer
        Dim iRowNumber As Integer

        Dim iRowCount As Integer
        Dim iColCount As Integer

        Dim objListItem As ListViewItem


        Try

            ' Only items are cleared, not columns, so a second SetListView call would add
            ' duplicate headers.
            p_LvwLog.Items.Clear()

            iRowCount = p_DsLog.Tables(0).Rows.Count

            iColCount = p_DsLog.Tables(0).Columns.Count

            With p_DsLog
                For iRowNumber = 0 To iRowCount - 1
                    For iColNumber = 0 To iColCount - 1
                        ' Column 0 is never read: the item text is the 1-based row position, so
                        ' the row at index 0 shows "1" whatever its AutoId holds.
                        If iColNumber = 0 Then
                            objListItem = p_LvwLog.Items.Add(CStr(iRowNumber + 1))
                        ElseIf .Tables(0).Columns(iColNumber).ColumnName = "Status" Then
                            ' Status may be a number or a Boolean, so both forms are compared. Any
                            ' value other than 0, 1, 2 or 3 adds no subitem, which moves every
                            ' later cell in that row one column left.
                            If .Tables(0).Rows(iRowNumber).Item(iColNumber) = 0 OrElse .Tables(0).Rows(iRowNumber).Item(iColNumber) = False Then
                                objListItem.SubItems.Add("Failure")

                                ' Red text depends on the DataTable's own name, not on sTableName,
                                ' and applies to the whole item at this row index.
                                If .Tables(0).TableName = "Status" Then
                                    p_LvwLog.Items.Item(iRowNumber).ForeColor = Color.Red
                                End If
                            ElseIf .Tables(0).Rows(iRowNumber).Item(iColNumber) = 1 OrElse .Tables(0).Rows(iRowNumber).Item(iColNumber) = True Then
                                objListItem.SubItems.Add("Success")
                            ElseIf .Tables(0).Rows(iRowNumber).Item(iColNumber) = 2 Then
                                objListItem.SubItems.Add("In progress")
                            ElseIf .Tables(0).Rows(iRowNumber).Item(iColNumber) = 3 Then
                                objListItem.SubItems.Add("Skipped")
                            End If
                        ElseIf .Tables(0).Columns(iColNumber).ColumnName = "ResellerOrSite" Then
                            ' The StatusFor number that AddToStatusLog stores, shown by name:
                            ' Reseller, Site or User.
                            objListItem.SubItems.Add(CType(.Tables(0).Rows(iRowNumber).Item(iColNumber), LogManager.StatusFor).ToString())

                        Else
                            If IsDBNull(.Tables(0).Rows(iRowNumber).Item(iColNumber)) = True Then
                                objListItem.SubItems.Add("")
                            Else
                                objListItem.SubItems.Add(CType(.Tables(0).Rows(iRowNumber).Item(iColNumber), String))
                            End If

                        End If
                    Next
                Next
            End With

        Catch ex As Exception
            ' If filling fails, a message box shows the error, and any rows added before the
            ' failure stay in the list.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Minonex Pro For Windows Migration-Import Utility")
        End Try

    End Sub

    Private Sub lvwLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwLog.Click
        Dim objFSO As New Scripting.FileSystemObjectClass()


        Try
            ' Only a Status row whose fourth column reads Failure, in any letter case, opens a
            ' file. Subitem 0 is the item text, so index 3 is the fourth column and index 4 is the
            ' fifth.
            If sTableName = "Status" AndAlso lvwLog.SelectedItems(0).SubItems(3).Text.ToUpper = "FAILURE" Then
                ' Opening the file for reading and closing it at once checks that it exists, so a
                ' FileNotFoundException reaches the Catch before Notepad starts.
                objFSO.OpenTextFile(lvwLog.SelectedItems(0).SubItems(4).Text, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateFalse).Close()
                ' The path is quoted so that spaces survive, and Wait False returns without
                ' waiting for Notepad to close.
                Shell("Notepad """ & lvwLog.SelectedItems(0).SubItems(4).Text & """", AppWinStyle.NormalFocus, False, -1)
            End If
        Catch ex As IO.FileNotFoundException
            MsgBox("File does not exists on " & lvwLog.SelectedItems(0).SubItems(4).Text, MsgBoxStyle.Critical, "Minonex Pro For Windows Migration-Import Utility")
        Finally
            objFSO = Nothing
        End Try
    End Sub

End Class
