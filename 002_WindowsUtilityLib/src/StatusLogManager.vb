' Binds a LogManager to the Status table, which records per-reseller, per-site or per-user task
' results under a name. AddToStatusLog inserts such a row, GetListOfResellersOrSites returns the
' names recorded for one StatusFor kind, and CheckIfSiteImportedInCurrentRun reads a domain's
' stored status. All three run on the connection the base constructor opens, so they must be
' called before CloseConnection.
Imports System.Data.OleDb
Public Class StatusLogManager
    Inherits LogManager

#Region "Constructor"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : Constructor to initialize Table name i.e. status
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal dbPath As String, Optional ByVal lblProgress As Label = Nothing)
        MyBase.New("Status", dbPath, lblProgress)
    End Sub
#End Region

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : It gives you list of the Resellers or Site
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GetListOfResellersOrSites(ByVal bResellerOrSite As StatusFor) As String()
        Dim dtrResellerList As OleDbDataReader = Nothing
        Dim strListOfResellers As String() = Nothing
        Dim strQuery As String = Nothing
        ' The enum goes into the query as its number, so Site filters on 1.
        strQuery = "SELECT ResellerOrSiteName From Status Where ResellerOrSite = " & CInt(bResellerOrSite)
        Dim cmdGetListOfResellers As New OleDbCommand
        Dim lstList As String = ""
        Try    'Start: Get List of Resellers
            cmdGetListOfResellers.CommandType = Data.CommandType.Text
            cmdGetListOfResellers.CommandText = strQuery
            cmdGetListOfResellers.Connection = Me.m_OleDbConn
            dtrResellerList = cmdGetListOfResellers.ExecuteReader()

            ' Names are joined with commas and then split, so rows "a" and "b" give {"a", "b"}; a
            ' name that itself contains a comma comes back as two entries.
            While (dtrResellerList.Read)
                If (lstList = "") Then
                    lstList = lstList + dtrResellerList("ResellerOrSiteName")
                Else
                    lstList = lstList + ("," + dtrResellerList("ResellerOrSiteName"))
                End If
            End While
            If (lstList = "") Then
                ' With no matching rows the result is Nothing, not an empty array.
                Return Nothing
            Else
                strListOfResellers = lstList.Split(",")
            End If
        Finally
            If dtrResellerList IsNot Nothing Then dtrResellerList.Close()
            dtrResellerList = Nothing
            cmdGetListOfResellers = Nothing
            'End: Get List of Resellers
        End Try
        Return strListOfResellers

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose: To add record in StatusLogManager
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub AddToStatusLog(ByVal bResellerOrSite As StatusFor, ByVal resellerOrSiteName As String, ByVal taskDesc As String, ByVal intStatus As Integer, _
                              Optional ByVal outputFileName As String = "")
        Dim rowAdded As Integer
        Dim cmdStatusOfSite As New OleDbCommand
        Dim strInsertQuery As String
        Try
            ' Values are built into the SQL text with single quotes doubled, so O'Brien is stored
            ' from 'O''Brien'; a Nothing name or task makes Replace throw NullReferenceException.
            strInsertQuery = "INSERT INTO Status (ResellerOrSite,ResellerOrSiteName, Task, Status,OutputFileName)"
            ' The kind is stored as its StatusFor number: 0 reseller, 1 site, 2 user.
            strInsertQuery = strInsertQuery & "Values(" & CInt(bResellerOrSite).ToString & ", '"
            strInsertQuery = strInsertQuery & resellerOrSiteName.Replace("'", "''") & "','"
            strInsertQuery = strInsertQuery & taskDesc.Replace("'", "''") & "',"
            ' Stored exactly as given; CheckIfSiteImportedInCurrentRun treats 3 as a failure.
            strInsertQuery = strInsertQuery & intStatus.ToString & ", '"
            strInsertQuery = strInsertQuery & outputFileName.Replace("'", "''") & "')"

            cmdStatusOfSite.CommandType = Data.CommandType.Text
            cmdStatusOfSite.CommandText = strInsertQuery
            cmdStatusOfSite.Connection = m_OleDbConn
            rowAdded = cmdStatusOfSite.ExecuteNonQuery()
            'insertion success
        Finally
            cmdStatusOfSite = Nothing
            strInsertQuery = Nothing
            rowAdded = Nothing
        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Purpose : To check record in StatusLog Table depending on siteStatus(which indicates site imported or failure)
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function CheckIfSiteImportedInCurrentRun(ByVal domainName As String) As Boolean
        Dim cmdStatusOfSite As OleDbCommand
        Dim strCheckStatusQuery As String
        Dim statusOfSite As Integer
        Const enumSiteImportStatusFailure As Integer = 3
        Dim blflag As Boolean

        ' The domain name is quote-doubled the same way as in AddToStatusLog, so the lookup
        ' matches the stored text.
        strCheckStatusQuery = "Select Status From Status Where ResellerOrSiteName = '" & domainName.Replace("'", "''") & "'"
        Try
            cmdStatusOfSite = New OleDbCommand(strCheckStatusQuery)
            cmdStatusOfSite.Connection = m_OleDbConn
            ' Only the first matching row is checked. A domain with no row was not imported.
            statusOfSite = CType(If(cmdStatusOfSite.ExecuteScalar(), enumSiteImportStatusFailure), Integer)
            ' Only status 3 counts as failure; any other stored number, for example 1, counts as
            ' imported.
            If statusOfSite = enumSiteImportStatusFailure Then
                blflag = False
            Else
                blflag = True
            End If

        Finally
            cmdStatusOfSite = Nothing
        End Try
        Return blflag
    End Function
End Class
