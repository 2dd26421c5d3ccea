' Holds the module-wide constant used as the title of the application's message boxes.
Option Strict On
Option Explicit On 

Module ImportUtility

#Region " Constants "

    Public Const MODULE_NAME As String = "Minonex Pro For Windows Migration-Import Utility" 'v1.0.2342

#End Region

End Module
