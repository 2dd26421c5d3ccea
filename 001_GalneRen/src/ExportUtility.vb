' Holds the title string that the export utility's message boxes show.
Option Strict On
Option Explicit On 
Imports ExportBusinessLib
Imports WindowsUtilityLib


Module ExportUtility
    Public Const MODULE_NAME As String = "Minonex Pro for Windows Migration-Export Utility"
End Module
