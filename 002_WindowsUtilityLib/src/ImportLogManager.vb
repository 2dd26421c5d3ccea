'--------------------------------------------
'Description   :  This class is used to Log Completed and Failed tasks 
'                 for Import tool 
'                 This Inherits all properties and methods from LogManager class and 
'                 specifies logging information
'                 specifically for Import tool
'==========================================================================================================================================
''' <summary>
''' Logs to the ImportLog table. Messages come from LogMaster as for every LogManager.
''' </summary>
Public Class ImportLogManager
    Inherits LogManager

#Region "Constructor"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Constructor to initiailize table name ie. ImportLog
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal dbPath As String, Optional ByVal lblProgress As Label = Nothing)
        ' This name is used directly in the SQL text and as the prefix of the text file name.
        MyBase.New("ImportLog", dbPath, lblProgress)
    End Sub
#End Region
End Class
