' Lets the user pick sites for export from a list shown 25 rows per page, with checkboxes. The
' list comes from ServerExportManager.GetListOfSites. Checked rows are saved per page in three
' shared arrays indexed by page and slot. FillInCheckedItems writes the current page into those
' arrays before any page change or navigation, and ShowCheckedItems re-checks rows after a page is
' redrawn. Next gathers every page's saved picks, maps the display name back to "@ApplianceAdmin@"
' and hands them to frmExportUtility. Previous returns to frmExportWizard.
Imports System.Windows.Forms.ListView
Imports ExportBusinessLib.ServerExportManager


Public Class frmSelection

    ''' <summary>
    ''' Holds the SiteOwnerData records from GetListOfSites. Each page shows the slice from
    ''' page*PageSize up to the next page boundary.
    ''' </summary>
    Dim m_arrSiteOwnerData As Array
    Dim m_arrSelectedSiteOwnerData() As SiteOwnerData
    Dim m_currentRow As Long
    Dim m_currentPageNo As Integer
    Dim m_totalNoOfPages As Integer
    Dim m_totalNoOfRecords As Integer
    ''' <summary>
    ''' Shared with the arrays below, so they are sized only once per process. Saved checks outlive
    ''' this form instance, which matters when the wizard is reopened through Previous.
    ''' </summary>
    Private Shared isInitialized As Boolean = False
    ''' <summary>
    ''' Indexed by page and slot. A non-zero value is the 1-based row number of a checked item
    ''' within its page, and 0 marks an empty slot. m_arrSiteName and m_arrSiteOwner hold that
    ''' item's text in the same slot.
    ''' </summary>
    Private Shared m_arrCheckedItem(0, 0) As Integer
    Private Shared m_arrSiteName(0, 0) As String
    Private Shared m_arrSiteOwner(0, 0) As String
    Const PageSize As Integer = 25

    ''' <summary>
    ''' Column positions of a ListView row: the blank text column carries the checkbox, then owner,
    ''' site and the row number within the page.
    ''' </summary>
    Const IndexNumber As Integer = 0
    Const SiteOwnerName As Integer = 1
    Const SiteName As Integer = 2
    Const SRNumber As Integer = 3

    Const APPLIANCE_DISPLAY_NAME As String = "Appliance Admin"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        'Fill the arrays to save the values
        FillInCheckedItems()
        If ((IsSingleSiteSelectd() = False)) Then
            MsgBox("Please select at least single Site to Export.", MsgBoxStyle.Critical, "Minonex Pro for Windows Migration-Export Utility")
            Return
        End If

        Me.Hide()


        Dim objfrmExportUtility As New frmExportUtility(GetSelectedSiteOwnerData())

        objfrmExportUtility.Show()
        Me.Close()

    End Sub

    Private Sub frmSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Fill the array siteOnwerData with values
        FillArray()
        'Fill the ListView with these values
        FillListView()
        'Show the Checked Items in the ListView
        ShowCheckedItems()

    End Sub

    Private Sub FillListView()
        Dim i, nTempRowCount As Integer
        Dim nCounter As Object
        Dim strName As String
        Dim ListIt As ListViewItem
        nCounter = 1
        ' For page 2 with 60 records, the start is 50 and the end of 75 is capped to 60, so rows
        ' 50 to 59 are shown as numbers 1 to 10.
        nTempRowCount = (Me.m_currentPageNo * PageSize)
        i = nTempRowCount + PageSize
        If i > m_totalNoOfRecords Then
            i = m_totalNoOfRecords
        End If
        lvwSites.Items.Clear()
        ' The For end bound is evaluated once, before i is reused as the loop variable.
        For i = nTempRowCount To i - 1
            ListIt = lvwSites.Items.Add("")
            strName = ReplaceAppliancAdminNameForUI(CType(m_arrSiteOwnerData(i), SiteOwnerData).ownerName)
            ListIt.SubItems.Add(strName)
            ListIt.SubItems.Add(CType(m_arrSiteOwnerData(i), SiteOwnerData).siteName)
            ListIt.SubItems.Add(nCounter)
            nCounter = nCounter + 1
        Next i
    End Sub
    'This fucntion checks if single site is selected or not
    Private Function IsSingleSiteSelectd() As Boolean
        Dim nCounterRow, i As Integer
        ' Returns True at the first non-zero saved slot it finds.
        For nCounterRow = 0 To (Me.m_arrSiteOwnerData.Length - 1) / PageSize
            For i = 0 To lvwSites.Items.Count - 1
                If (Me.m_arrCheckedItem(nCounterRow, i) <> 0) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    Private Function ReplaceAppliancAdminNameForUI(ByVal ownerName As String) As String
        If ownerName = "@ApplianceAdmin@" Then
            Return Me.APPLIANCE_DISPLAY_NAME
        End If
        Return ownerName
    End Function

    Private Function ReplaceAppliancAdminNameForExport(ByVal ownerName As String) As String
        If ownerName = Me.APPLIANCE_DISPLAY_NAME Then
            Return "@ApplianceAdmin@"
        End If
        Return ownerName
    End Function

    Private Function GetSelectedSiteOwnerData() As SiteOwnerData()
        Dim nCounter, nCounterRow, nIndexRow As Integer
        For nCounterRow = 0 To Me.m_totalNoOfPages - 1
            ' Sizes the result to the total record count, which bounds how many items can be
            ' picked. The array is trimmed after the loop.
            ReDim Preserve m_arrSelectedSiteOwnerData(m_arrSiteOwnerData.Length - 1)
            For nCounter = 0 To PageSize - 1
                If (Me.m_arrCheckedItem(nCounterRow, nCounter) <> 0) Then
                    m_arrSelectedSiteOwnerData(nIndexRow).siteName = Me.m_arrSiteName(nCounterRow, nCounter)
                    ' Owners from FillInCheckedItems carry the display text, while cmdSelectAll
                    ' stores the raw name. Both end up as "@ApplianceAdmin@" here.
                    m_arrSelectedSiteOwnerData(nIndexRow).ownerName = ReplaceAppliancAdminNameForExport(Me.m_arrSiteOwner(nCounterRow, nCounter))
                    nIndexRow += 1
                End If
            Next
        Next
        ' With no picks, nIndexRow is 0 and this leaves an empty array. cmdNext only calls this
        ' after IsSingleSiteSelectd returns True.
        ReDim Preserve m_arrSelectedSiteOwnerData(nIndexRow - 1)
        Return m_arrSelectedSiteOwnerData
    End Function

    Private Sub FillArray()
        m_arrSiteOwnerData = ExportBusinessLib.ServerExportManager.GetListOfSites()
        Me.m_totalNoOfRecords = m_arrSiteOwnerData.Length
        CalculatePageCount()
        EnableDisablePageButtons()
    End Sub

    Private Sub CalculatePageCount()
        Dim nCalulationBaseNumber, nRemainder As Integer
        ' Rounds up to whole pages. With 60 records, the remainder is 10, the base is 50 and there
        ' are 2 pages, plus 1 makes 3. With 25 records there is 1 page, and with 0 records there
        ' are 0 pages.
        nRemainder = m_totalNoOfRecords Mod PageSize
        nCalulationBaseNumber = m_totalNoOfRecords - nRemainder
        If nCalulationBaseNumber > 0 Then
            m_totalNoOfPages = nCalulationBaseNumber / PageSize
        Else
            m_totalNoOfPages = 0
        End If
        If nRemainder > 0 Then
            m_totalNoOfPages += 1
        End If
        If isInitialized = False Then
            ' VB bounds are upper indexes, so each array has m_totalNoOfPages+1 rows and
            ' PageSize+1 columns.
            Me.m_arrCheckedItem = New Integer(m_totalNoOfPages, PageSize) {}
            Me.m_arrSiteName = New String(m_totalNoOfPages, PageSize) {}
            Me.m_arrSiteOwner = New String(m_totalNoOfPages, PageSize) {}
            isInitialized = True
        End If
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        FillInCheckedItems()
        Me.Hide()
        Dim objfrmExportWizard As New frmExportWizard
        ' sExportType is set through the type name, so it is a shared field that the new wizard
        ' reads.
        frmExportWizard.sExportType = ExportBusinessLib.ServerExportManager.EXPORTTYPE.SELECTED_SITES
        ' Modal, so this form closes only after the wizard is dismissed.
        objfrmExportWizard.ShowDialog()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        End
    End Sub

    Private Sub HandlePageEvent(ByVal currentPageNo As Integer)
        ' This must run while m_currentPageNo still names the page being left, because
        ' FillInCheckedItems writes to that page's row.
        FillInCheckedItems()        'get the user input and save them
        Me.m_currentPageNo = currentPageNo
        m_currentRow = PageSize * m_currentPageNo
        FillListView()
        EnableDisablePageButtons() 'enable Of disable The button depending upon where we are
        ShowCheckedItems() 'show whether any items were checked earlier
    End Sub

    'handles the Next button for subscription Id Click Event
    Private Sub cmdGridNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGridNext.Click
        HandlePageEvent(m_currentPageNo + 1)
    End Sub

    'handles the Prev button for subscription Id Click Event
    Private Sub cmdGridPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGridPrev.Click
        HandlePageEvent(m_currentPageNo - 1)
    End Sub

    Private Sub cmdGridFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGridFirst.Click
        HandlePageEvent(0)
    End Sub

    Private Sub cmdGridLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGridLast.Click
        HandlePageEvent(m_totalNoOfPages - 1)
    End Sub


    Private Function EnableDisablePageButtons()
        'Make sure we enable the previous and next buttons.
        cmdGridFirst.Enabled = True
        cmdGridPrev.Enabled = True
        cmdGridNext.Enabled = True
        cmdGridLast.Enabled = True
        ' With a single page, or none, both checks apply, so all four buttons end up disabled.
        If (m_currentPageNo = 0) Then
            cmdGridFirst.Enabled = False
            cmdGridPrev.Enabled = False
        End If
        If (m_currentPageNo >= m_totalNoOfPages - 1) Then
            cmdGridNext.Enabled = False
            cmdGridLast.Enabled = False
        End If
    End Function

    Private Sub FillInCheckedItems()
        Dim checkedItem As ListViewItem
        Dim c_lngCount As Long
        ' Checked items are packed into slots from 0 in checked order, not by their row position.
        ' The row number in the SRNumber column records where each one sits.
        For Each checkedItem In lvwSites.CheckedItems

            Me.m_arrCheckedItem(Me.m_currentPageNo, c_lngCount) = CInt(checkedItem.SubItems(SRNumber).Text)
            Me.m_arrSiteName(Me.m_currentPageNo, c_lngCount) = checkedItem.SubItems(SiteName).Text
            Me.m_arrSiteOwner(Me.m_currentPageNo, c_lngCount) = checkedItem.SubItems(SiteOwnerName).Text
            c_lngCount = c_lngCount + 1
        Next
        ' Clears the slots after the last checked item, so boxes unticked on this page are dropped
        ' from the saved state.
        For c_lngCount = c_lngCount To Me.m_arrCheckedItem.GetLength(1) - 1
            Me.m_arrCheckedItem(Me.m_currentPageNo, c_lngCount) = 0
            Me.m_arrSiteName(Me.m_currentPageNo, c_lngCount) = ""
            Me.m_arrSiteOwner(Me.m_currentPageNo, c_lngCount) = ""
        Next
    End Sub
    'this checks the items in the listview
    Private Sub ShowCheckedItems()
        Dim c_lngCount As Long
        For c_lngCount = 0 To Me.PageSize - 1
            If (Me.m_arrCheckedItem(Me.m_currentPageNo, c_lngCount) <> 0) Then
                ' Row numbers on each page start at 1, so subtracting 1 gives the ListView index.
                lvwSites.Items(Me.m_arrCheckedItem(Me.m_currentPageNo, c_lngCount) - 1).Checked = True
            End If
        Next
    End Sub
    Private Sub SelectAll()
        Dim i As Integer

        ' Affects only the rows now shown. cmdSelectAll fills the saved arrays for the other
        ' pages.
        For i = 0 To lvwSites.Items.Count - 1
            lvwSites.Items(i).Checked = True
        Next
    End Sub
    Private Sub DeselectAll()
        Dim i As Integer
        For i = 0 To lvwSites.Items.Count - 1
            lvwSites.Items(i).Checked = False
        Next
    End Sub

    Private Sub cmdSelectAllOnPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAllOnPage.Click
        SelectAll()
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim nPageCounter, nCounter As Integer
        Dim SiteInfo As SiteOwnerData
        Dim nTotalRecordCounter As Long
        For nPageCounter = 0 To Me.m_totalNoOfPages - 1
            For nCounter = 0 To Me.PageSize - 1
                'If we are on the last page, don't exceed the last record 
                If (nTotalRecordCounter >= Me.m_arrSiteOwnerData.Length) Then
                    Exit For
                End If
                ' Uses the same 1-based row number that FillListView assigns, so ShowCheckedItems
                ' can map it back to a row. The Exit For ends only the slot loop on the final,
                ' partial page.
                Me.m_arrCheckedItem(nPageCounter, nCounter) = nCounter + 1
                SiteInfo = CType(Me.m_arrSiteOwnerData(nTotalRecordCounter), SiteOwnerData)
                Me.m_arrSiteOwner(nPageCounter, nCounter) = SiteInfo.ownerName
                Me.m_arrSiteName(nPageCounter, nCounter) = SiteInfo.siteName
                nTotalRecordCounter = nTotalRecordCounter + 1
            Next
        Next
        SelectAll()
    End Sub

    Private Sub cmdDeSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeSelectAll.Click
        Dim nPageCounter, nCounter As Integer
        For nPageCounter = 0 To Me.m_totalNoOfPages - 1
            For nCounter = 0 To Me.PageSize - 1
                Me.m_arrCheckedItem(nPageCounter, nCounter) = 0
                Me.m_arrSiteName(nPageCounter, nCounter) = ""
                Me.m_arrSiteOwner(nPageCounter, nCounter) = ""
            Next
        Next
        ' Clears the saved checks on every page and drops any earlier gathered result, then
        ' unticks the rows on the current page.
        Me.m_arrSelectedSiteOwnerData = Nothing
        DeselectAll()
    End Sub

    Private Sub frmSelection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter acts like the Next button.
        If (e.KeyCode = Keys.Enter) Then
            cmdNext_Click(sender, e)
        End If
    End Sub

End Class
