''' <summary>
''' Logs to the ExportLog table. Messages come from LogMaster as for every LogManager.
''' </summary>
Public Class ExportLogManager
    Inherits LogManager

#Region "Constructor"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Constructor to initiailize table name ie. ExportLog
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal dbPath As String, Optional ByVal lblProgress As Label = Nothing)
        ' This name is used directly in the SQL text and as the prefix of the text file name.
        MyBase.New("ExportLog", dbPath, lblProgress)
    End Sub
#End Region

End Class
