' Shows the .txt files of one folder in a list view and opens the clicked file in Notepad. The
' folder path from the constructor is used by both handlers: Load fills the list with bare file
' names, and Click rebuilds the full path from the selected row's second column.
Option Strict On
Option Explicit On 

Public Class frmLogHistory
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal folderPath As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        m_folderPath = folderPath
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_folderPath As String
    Private Sub frmLogHistory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim listitem As ListViewItem

        Dim filesDetails As String() = System.IO.Directory.GetFiles(m_folderPath, "*.txt")
        For i = 0 To filesDetails.Length - 1
            'Remove path of the folder from array/files.
            filesDetails(i) = System.IO.Path.GetFileName(filesDetails(i))
        Next

        ' Sorting and then reversing puts the names in descending order, so "log2.txt" comes
        ' before "log1.txt".
        System.Array.Sort(filesDetails)
        'To sort the array on desending order
        System.Array.Reverse(filesDetails)

        For i = 0 To filesDetails.Length - 1
            ' The first column holds a 1-based row number, and the file name goes into the second
            ' column, which the Click handler reads.
            listitem = lvwLogFiles.Items.Add(CType((i + 1), String))
            listitem.SubItems.Add(filesDetails(i))
        Next
    End Sub


    Private Sub lvwLogFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwLogFiles.Click
        Try
            ' The full path is the folder joined to the selected file name with a backslash.
            Microsoft.VisualBasic.Shell("Notepad " + m_folderPath + "\" + lvwLogFiles.SelectedItems(0).SubItems(1).Text, AppWinStyle.NormalFocus)
        Catch ex As System.IO.FileNotFoundException
            MsgBox("File does not exists on " + m_folderPath + "\" + lvwLogFiles.SelectedItems(0).SubItems(1).Text, MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return
        End Try
    End Sub
End Class
