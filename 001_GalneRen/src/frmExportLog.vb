' Form that shows one log table from the last export run in a list view. The constructor turns the
' chosen enum value into a table-name string, and the Load handler reads that string to set the
' heading and some column widths. On load, a log manager opens MigrationLog.mdb under the tool
' path. SetListView builds one list column per data column, then FillListView adds one row per
' data row. On the Status view, clicking a row that shows "Failure" runs the file-open and Notepad
' steps.
Option Explicit On 

Imports WindowsUtilityLib
Imports ExportBusinessLib


Public Class frmExportLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values that pick which log the form shows; getTableName maps each one to its table-name
    ''' string.
    ''' </summary>
    Public Enum TableName
        ImportLog
        ExportLog
        Status
    End Enum

    Public Sub New(ByVal p_TableName As frmExportLog.TableName)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        sTableName = getTableName(p_TableName)
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private sTableName As String
    ''' <summary>
    ''' Returns the matching string for each listed value; any other value reaches the end and
    ''' returns Nothing.
    ''' </summary>
    Public Function getTableName(ByVal p_TableName As frmExportLog.TableName) As String
        If p_TableName = frmExportLog.TableName.Status Then
            Return "Status"
        ElseIf p_TableName = frmExportLog.TableName.ExportLog Then
            Return "ExportLog"
        ElseIf p_TableName = frmExportLog.TableName.ImportLog Then
            Return "ImportLog"
        End If
    End Function

    Private Sub frmExportLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For example, TableName.Status gives "Log Details For Status (Last Export Operation)".
        lblHead.Text = "Log Details For " & sTableName & " (Last Export Operation)"
        Dim LogManeger As New ExportLogManager(Utility.GetToolPathForUI + "\Database\MigrationLog.mdb", Nothing)
        ' GetLog is called twice: the first result builds the headers and the second fills the
        ' rows.
        SetListView(lvwLog, LogManeger.GetLog)
        FillListView(lvwLog, LogManeger.GetLog)
        LogManeger = Nothing
    End Sub

    Private Sub SetListView(ByVal p_LvwLog As ListView, ByVal p_DsLog As DataSet)

        Dim i As Integer
        ' Adds exactly one list column for each data column, including zero-width ones, so the
        ' index j in FillListView matches the list column index.
        For i = 0 To p_DsLog.Tables(0).Columns.Count - 1
            If p_DsLog.Tables(0).Columns(i).ColumnName = "AutoId" Then
                p_LvwLog.Columns.Add("Sr. No.", 50, HorizontalAlignment.Left)
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "Task" Then
                ' The Status view gets a 385-pixel Task column and the other views get 365.
                If sTableName = "Status" Then
                    p_LvwLog.Columns.Add("Task Description", 385, HorizontalAlignment.Left)
                Else
                    p_LvwLog.Columns.Add("Task Description", 365, HorizontalAlignment.Left)
                End If
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "StartTime" Then
                p_LvwLog.Columns.Add("Start Time", 135, HorizontalAlignment.Left)
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "Server" Then
                ' Width 0 keeps Server in the column order while hiding it.
                p_LvwLog.Columns.Add(p_DsLog.Tables(0).Columns(i).ColumnName, 0, HorizontalAlignment.Left)
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "ResellerOrSite" Then
                p_LvwLog.Columns.Add("Reseller or Site", 120, HorizontalAlignment.Left)
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "Status" Then
                p_LvwLog.Columns.Add(p_DsLog.Tables(0).Columns(i).ColumnName, 60, HorizontalAlignment.Left)
            ElseIf p_DsLog.Tables(0).Columns(i).ColumnName = "OutputFileName" Then
                ' OutputFileName is hidden the same way at width 0.
                p_LvwLog.Columns.Add(p_DsLog.Tables(0).Columns(i).ColumnName, 0, HorizontalAlignment.Left)
            Else
                p_LvwLog.Columns.Add(p_DsLog.Tables(0).Columns(i).ColumnName, 150, HorizontalAlignment.Left)
            End If
        Next
    End Sub

    Private Sub FillListView(ByVal p_LvwLog As ListView, ByVal p_DsLog As DataSet)
        ' Set to True, so the comparison with IsDBNull below is true only for database nulls.
        Dim oTogle As Boolean = True
        Try
            Dim i, j As Integer

            Dim Lstitm As ListViewItem
            p_LvwLog.Items.Clear()
            For i = 0 To p_DsLog.Tables(0).Rows.Count - 1
                For j = 0 To p_DsLog.Tables(0).Columns.Count - 1
                    If j = 0 Then
                        ' The first data column is replaced by the row number, so row i shows i +
                        ' 1 and its own value is never shown.
                        Lstitm = p_LvwLog.Items.Add(i + 1)
                    Else
                        If p_DsLog.Tables(0).Columns(j).ColumnName = "Status" Then
                            ' A stored "False" shows as "Failure"; any other value shows as
                            ' "Success".
                            If p_DsLog.Tables(0).Rows(i)(j) = "False" Then
                                Lstitm.SubItems.Add("Failure")
                                ' Red text depends on the DataTable's own name, not on sTableName.
                                If p_DsLog.Tables(0).TableName = "Status" Then
                                    p_LvwLog.Items.Item(i).ForeColor = Color.Red
                                End If
                            Else
                                Lstitm.SubItems.Add("Success")
                            End If
                        ElseIf p_DsLog.Tables(0).Columns(j).ColumnName = "ResellerOrSite" Then
                            ' "False" shows as "Reseller"; any other value, including null, shows
                            ' as "Site".
                            If p_DsLog.Tables(0).Rows(i)(j) = "False" Then
                                Lstitm.SubItems.Add("Reseller")
                            Else
                                Lstitm.SubItems.Add("Site")
                            End If
                        Else
                            If IsDBNull(p_DsLog.Tables(0).Rows(i)(j)) = oTogle Then
                                Lstitm.SubItems.Add("")
                            Else
                                Lstitm.SubItems.Add(CType(p_DsLog.Tables(0).Rows(i)(j), String))
                            End If

                        End If
                    End If
                Next
            Next
        Catch Ex As Exception
            ' Any error stops the fill and shows its message, leaving the rows already added in
            ' place.
            MsgBox(Ex.Message, MsgBoxStyle.Critical, MODULE_NAME)
        End Try
    End Sub


    Private Sub lvwLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwLog.Click
        Dim flsys As Scripting.FileSystemObjectClass
        Dim myFile As Scripting.TextStream
        flsys = New Scripting.FileSystemObjectClass
        ' Only FileNotFoundException is caught here; the Finally block still releases the file
        ' system object when other errors pass through.
        Try
            If sTableName = "Status" Then
                ' Only reads the first selected item, and acts only when its fourth cell reads
                ' "Failure".
                If lvwLog.SelectedItems(0).SubItems(3).Text = "Failure" Then
                    myFile = flsys.OpenTextFile(lvwLog.SelectedItems(0).SubItems(3).Text, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateFalse)
                    myFile.Close()
                    ' Opens Notepad through Shell with the same cell text as its argument.
                    Shell("Notepad " + lvwLog.SelectedItems(0).SubItems(3).Text, AppWinStyle.NormalFocus)
                End If
            End If
        Catch Ex As IO.FileNotFoundException
            MsgBox("File does not exists on " + lvwLog.SelectedItems(0).SubItems(3).Text, MsgBoxStyle.Critical, MODULE_NAME)
        Finally
            flsys = Nothing
        End Try

    End Sub
End Class
