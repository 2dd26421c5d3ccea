' Stand-in for BrowseFolderDialog.dll, an outside library that shows the Windows shell's folder
' browser. Here Windows Forms' FolderBrowserDialog does the work. Only the member the kit calls.
Imports System.Windows.Forms

Namespace BrowseFolderDialog

    Public Class BrowseFolder

        ' The chosen folder, or "" when the user cancels. The owner window handle is not used.
        Public Function BrowseForFolder(ByVal hwndOwner As Integer, ByVal title As String) As String
            Using dialog As New FolderBrowserDialog()
                dialog.Description = title
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.SelectedPath
            End Using
            Return ""
        End Function

    End Class

End Namespace
