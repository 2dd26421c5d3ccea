' Lists the ".txt" files of one folder in a numbered list view and opens a clicked file in
' Notepad. The folder path is stored by the constructor and then read by both the Load and Click
' handlers.
Option Strict On
Option Explicit On 

Public Class frmLogHistory
    Inherits System.Windows.Forms.Form

    Private m_FolderPath As String

    Public Sub New(ByVal folderPath As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        'Add any initialization after the InitializeComponent() call

        m_FolderPath = folderPath
        InitializeComponent()
    End Sub

#Region " Form Load Handler "

    Private Sub frmLogHistory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim LstItem As ListViewItem
        Dim i As Integer
        Dim log_files() As String

        log_files = System.IO.Directory.GetFiles(m_FolderPath, "*.txt")
        ' Reversing shows the files in the opposite order to the one "GetFiles" returns them in.
        Array.Reverse(log_files)
        For i = 0 To log_files.Length - 1
            ' The first column holds a 1-based position, so three files show as 1, 2 and 3.
            LstItem = Me.lvwLogFiles.Items.Add(((i + 1).ToString))
            LstItem.SubItems.Add(System.IO.Path.GetFileName(log_files(i))) 'v1.0.2342

        Next
    End Sub

#End Region

#Region " ListView Click "

    Private Sub lvwLogFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwLogFiles.Click
        Try
            ' The path is rebuilt from the stored folder and the file-name sub-item, then quoted
            ' so names containing spaces reach Notepad as one argument.
            Shell("Notepad """ & Me.m_FolderPath & "\" & Me.lvwLogFiles.SelectedItems(0).SubItems(1).Text & """", AppWinStyle.NormalFocus)
        Catch ex As System.IO.FileNotFoundException
            MsgBox("File does not exists on " & Me.lblHeading.Text & "\" & Me.lvwLogFiles.SelectedItems(0).SubItems(1).Text, MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, MODULE_NAME) 'v1.0.2342

        End Try
    End Sub

#End Region

End Class
