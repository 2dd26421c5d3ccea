Imports System.Data.OleDb


''' <summary>
''' Reads the SiteData and ResellerData sheets of one workbook. The Jet 4.0 provider used here is
''' only available to 32-bit processes.
''' </summary>
Public Class ExcelHelper

    ' Instance Variables
    Private m_excelData_FQN As String

    ''' <summary>
    ''' Parameterized Contstructor
    ''' </summary>
    ''' <param name="excelFilePath">Excel File Name with Full Path</param>
    ''' <remarks></remarks>
    Sub New(ByVal excelFilePath As String)

        ServerExportManager.m_objExportLog.AddToLog(TraceId.EXCEL_HELPER_PARAMETERIZED_CONSTRUCTOR_CALLED)

        m_excelData_FQN = excelFilePath

        ServerExportManager.m_objExportLog.AddToLog(TraceId.EXCEL_HELPER_PARAMETERIZED_CONSTRUCTOR_EXITED)

    End Sub

    ''' <summary>
    ''' Gets the Excel Data 
    ''' </summary>
    ''' <returns>Dataset</returns>
    ''' <remarks>Data from Different Excel Sheets are filled in Differnet Data Tables and returned as DataSet</remarks>
    Public Function GetExcelData() As DataSet

        ServerExportManager.m_objExportLog.AddToLog(TraceId.GET_EXCEL_DATA_IN_DATA_SET_METHOD_CALLED)

        Dim excelData As DataSet
        Dim dataAdapter As OleDbDataAdapter
        Dim objConnection As OleDbConnection

        objConnection = New OleDbConnection("provider=Microsoft.Jet.OLEDB.4.0; data source=" & m_excelData_FQN & "; Extended Properties=Excel 4.0;")

        ' [SiteData$] names the worksheet SiteData. By default the provider takes the first row as
        ' column names, so the sheet needs DomainName and LoginSuffix headers.
        dataAdapter = New OleDbDataAdapter("Select DomainName, LoginSuffix from [SiteData$]", objConnection)
        excelData = New DataSet()
        ' Callers look up the tables by the names "SiteData" and "ResellerData", so these names
        ' must stay in step with them.
        dataAdapter.Fill(excelData, "SiteData")

        dataAdapter = New OleDbDataAdapter("Select ResellerName, DomainName, LoginSuffix from [ResellerData$]", objConnection)
        dataAdapter.Fill(excelData, "ResellerData")

        objConnection.Close()

        ServerExportManager.m_objExportLog.AddToLog(TraceId.GET_EXCEL_DATA_IN_DATA_SET_METHOD_EXITED)

        Return excelData

    End Function
End Class
