' Hosts one of four user-enrollment child forms and keeps a paged, searchable list of users beside
' it in step with that child. The constructor picks the child by page type and stores it in a
' WithEvents field, so the child's add, update, delete, reload and dirty events come back to
' handlers here. Those handlers refresh or reselect the list, and they lock the list while the
' child holds unsaved edits. Selecting an entry asks the child to load that user. The navigation
' and search handlers first change the shared page counter m_iCurrentPage and then call
' LoadUserList, which fetches one page of ILIMIT users and lets UpdatePagination correct the page
' and set up the toolbar.
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports XPressEntry


Public Class frmHostUsers : Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' The Handles clauses below bind to whatever object is assigned here, so the assignment in the
    ''' constructor is what wires up every child event.
    ''' </summary>
    Private WithEvents m_ChildForm As IUserDockInterface

    ''' <summary>
    ''' Panel1 is re-enabled because RecordDirty disables it while the child edits. The search text
    ''' and the last filter are both cleared so that the new user is not hidden by an old search
    ''' before its page is fetched.
    ''' </summary>
    Private Sub ChildFormUserAdded(iUserId As Integer) Handles m_ChildForm.UserAdded
        SplitContainer1.Panel1.Enabled = True
        txtSearch.Text = ""
        m_sLastFilter = ""
        LoadUserListOnAdd(iUserId)
        If lstRecords.Items.Count > 0 Then
            ItemWithID.SetComboEntryListBox(lstRecords, iUserId, False)
        End If

    End Sub

    Public Function GetChildForm() As IUserDockInterface
        Return m_ChildForm
    End Function

    ''' <summary>
    ''' Appends a comma and the child's full runtime type name to the base persist string, so a
    ''' saved layout entry also records which child this host held. This needs m_ChildForm to be set
    ''' already.
    ''' </summary>
    Protected Overrides Function GetPersistString() As String
        Return MyBase.GetPersistString() & "," & m_ChildForm.GetType().ToString()
    End Function


    Public Sub New(ByVal settings As cSettingsVariables, ByVal udfs As List(Of UDFData), ByVal gp As Ralvaria.Models.modXPEModelDataTypes.GUARD_PAGES)

        ' This call is required by the designer.
        InitializeComponent()
        Dim strErr As String = ""
        Dim frm As Form = Nothing

        ' Each branch follows the same steps: create the child, cast it to IUserDockInterface
        ' (CType throws if the form does not implement it), let the child dock itself into dpHost,
        ' and set the tab caption.
        If gp = modXPEModelDataTypes.GUARD_PAGES.ENROLL_NEW Then
            frm = New frmEnroll(settings, udfs)
            m_ChildForm = CType(frm, IUserDockInterface)
            m_ChildForm.DockIntoHostForm(dpHost, strErr)
            Me.Text = "Enroll"
        ElseIf gp = modXPEModelDataTypes.GUARD_PAGES.ENROLL_VISITOR Then
            frm = New frmVisitor(settings, udfs)
            m_ChildForm = CType(frm, IUserDockInterface)
            m_ChildForm.DockIntoHostForm(dpHost, strErr)
            Me.Text = "Enroll Visitor"
        ElseIf gp = modXPEModelDataTypes.GUARD_PAGES.EDUCATION_USERS Then
            frm = New frmEducationEnroll(settings, udfs)
            m_ChildForm = CType(frm, IUserDockInterface)
            m_ChildForm.DockIntoHostForm(dpHost, strErr)
            Me.Text = "Edu Enroll"
        ElseIf gp = modXPEModelDataTypes.GUARD_PAGES.BLUVISION_ENROLL Then
            frm = New frmBluvisionEnroll(settings, udfs)
            m_ChildForm = CType(frm, IUserDockInterface)
            m_ChildForm.DockIntoHostForm(dpHost, strErr)
            Me.Text = "Enroll"
        End If
        ' gp must be one of the four page types above, or frm is still Nothing here.
        If Not frm.Icon Is Nothing Then
            ' The host takes the child's icon, so its tab shows the same icon as the docked form.
            Me.Icon = frm.Icon
        End If
    End Sub
    ''' <summary>
    ''' The call may come from a worker thread. BeginInvoke queues this same method on the UI thread
    ''' and returns at once, so the child receives the settings later, on its own thread.
    ''' </summary>
    Sub HandleSettingsChanged(settings As cSettingsVariables)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New HandleSettingsChangedDelegate(AddressOf HandleSettingsChanged), {settings})
        Else
            m_ChildForm.SettingsChanged(settings)
        End If

    End Sub

    ''' <summary>
    ''' Works the same way as HandleSettingsChanged. The list is wrapped in a one-element Object
    ''' array, so it reaches the delegate as its single argument.
    ''' </summary>
    Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New HandleUDFsChangedDelegate(AddressOf HandleUDFsChanged), New Object() {lUDFs})
        Else
            m_ChildForm.UDFsChanged(lUDFs)
        End If

    End Sub

    Private Sub DockFormIntoForm(frmChild As Form)

        ' A form must stop being top-level before it can be parented inside another control. It is
        ' then made borderless and set to fill Panel2.
        frmChild.TopLevel = False
        frmChild.FormBorderStyle = FormBorderStyle.None
        frmChild.Parent = SplitContainer1.Panel2

        frmChild.Visible = True
        frmChild.Enabled = True
        frmChild.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Enabled = True
        SplitContainer1.Enabled = True

    End Sub

#Region "Databinding"

    ''' <summary>
    ''' Keeps the current selection across a reload. The selected item is remembered, the same page
    ''' is refetched, and the entry is reselected by its ID, not by its position.
    ''' </summary>
    Private Sub ChildformReloadUserList() Handles m_ChildForm.ReloadUserList
        SplitContainer1.Panel1.Enabled = True
        Dim iid As ItemWithID = Nothing
        If lstRecords.SelectedIndex > -1 Then
            iid = CType(lstRecords.Items(lstRecords.SelectedIndex), ItemWithID)
        End If
        LoadUserList()
        If Not iid Is Nothing Then
            ItemWithID.SetComboEntryListBox(lstRecords, iid.ID, False)
        End If

    End Sub

    ''' <summary>
    ''' Renames the selected entry in place without a database fetch. Assigning the item back to its
    ''' own index makes the ListBox redraw its text.
    ''' </summary>
    Private Sub ChildFormUserUpdated(iUserId As Integer, sUserName As String) Handles m_ChildForm.UserUpdated
        SplitContainer1.Panel1.Enabled = True
        If lstRecords.Items.Count > 0 Then
            If lstRecords.SelectedIndex > -1 Then
                Dim iid As ItemWithID = CType(lstRecords.Items(lstRecords.SelectedIndex), ItemWithID)
                iid.Name = sUserName
                lstRecords.Items(lstRecords.SelectedIndex) = iid
            Else
                lstRecords_SelectedIndexChanged(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refetches after a delete; if the current page is now past the end, LoadUserList pulls it
    ''' back. Selecting index 0 raises SelectedIndexChanged, which loads that user into the child.
    ''' </summary>
    Private Sub ChildformUserRemoved(iUserId As Integer) Handles m_ChildForm.UserDeleted
        SplitContainer1.Panel1.Enabled = True
        LoadUserList()
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' While the child reports unsaved changes, the list panel stays disabled, so no other user can
    ''' be selected until the child reports clean or another handler above re-enables it.
    ''' </summary>
    Private Sub RecordDirty(bDirty As Boolean) Handles m_ChildForm.RecordIsDirty
        SplitContainer1.Panel1.Enabled = Not bDirty
    End Sub
    Private m_iPageSize As Integer = 200
    ''' <summary>
    ''' Set only while Load runs, so filling the profile combo there does not trigger a second user
    ''' fetch through cboUserProfiles_SelectedIndexChanged.
    ''' </summary>
    Private m_bLoading = True

    Private Sub frmHostUsers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_bLoading = True
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

        LoadUserList()
        LoadUserProfilesCombo()

        ' Selecting the first entry raises SelectedIndexChanged, which loads that user into the
        ' child.
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
        m_bLoading = False
    End Sub

    Private Sub lstRecords_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRecords.SelectedIndexChanged
        ' Passes the ID stored in the item, not its row index, so the child loads the right user
        ' on any page.
        If lstRecords.SelectedIndex > -1 Then
            m_iLastIndex = lstRecords.SelectedIndex
            Dim iid As ItemWithID = CType(lstRecords.Items(lstRecords.SelectedIndex), ItemWithID)
            If Not iid Is Nothing Then
                m_ChildForm.LoadUserRecord(iid.ID)
            End If
        End If
    End Sub

#End Region

#Region "Database Stuff"

#Region "PageNav"

    ''' <summary>
    ''' Page size shared by the fetch, the offset arithmetic, the pagination toolbar and the
    ''' record-number jump box.
    ''' </summary>
    Private Const ILIMIT As Integer = 1000
    Private m_iOffset As Integer = -1
    Private m_iLastIndex As Integer = -1

    Private Sub ToolStripNavFirst_Click(sender As Object, e As EventArgs) Handles ToolStripNavFirst.Click
        m_iCurrentPage = 0
        LoadUserList()
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' UpdatePagination disables Back on page 0, and it clamps a negative page to 0 whenever the
    ''' toolbar is shown.
    ''' </summary>
    Private Sub ToolStripNavBack_Click(sender As Object, e As EventArgs) Handles ToolStripNavBack.Click
        m_iCurrentPage -= 1
        LoadUserList()
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Next is disabled by UpdatePagination once the page's upper bound reaches the total.
    ''' </summary>
    Private Sub ToolStripNavNext_Click(sender As Object, e As EventArgs) Handles ToolStripNavNext.Click
        m_iCurrentPage += 1
        LoadUserList()
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
    End Sub

    Private Sub ToolStripNavLast_Click(sender As Object, e As EventArgs) Handles ToolStripNavLast.Click
        ' This only flags a jump to the end. UpdatePagination turns any page above 999999 into the
        ' last page after the fetch reports the total, and LoadUserList fetches that page.
        m_iCurrentPage += 1000000
        LoadUserList()
        If lstRecords.Items.Count > 0 Then
            lstRecords.SelectedIndex = 0
        End If
    End Sub

    Private Sub ToolStripNav_Resize(sender As Object, e As EventArgs) Handles tsPageNav.Resize


    End Sub

    ''' <summary>
    ''' Any Enter with text reloads the list. A numeric entry first moves to the page holding that
    ''' record number. For example, with 2500 records, typing 9000 gives page 8; its start row 8000
    ''' is past the total, so UpdatePagination sets page 2, and LoadUserList refetches at offset
    ''' 2000. A number too large for CInt ends up in the Catch and is shown as a message.
    ''' </summary>
    Private Sub ToolStripTextBoxCurrentRecord_KeyUp(sender As Object, e As KeyEventArgs) Handles ToolStripTextBoxCurrentRecord.KeyUp
        If e.KeyCode = Keys.Enter Then
            If ToolStripTextBoxCurrentRecord.Text <> "" Then
                Try
                    If IsNumeric(ToolStripTextBoxCurrentRecord.Text) Then
                        Dim iForceSelectID As Integer = CInt(ToolStripTextBoxCurrentRecord.Text)
                        ' The page of ILIMIT records that holds the record: 1 to 1000 is page 0, 1001 page 1.
                        m_iCurrentPage = (iForceSelectID - 1) \ ILIMIT

                    End If
                    LoadUserList()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
            End If
        End If

    End Sub

    Private Sub ToolStripTextBoxCurrentRecord_TextChanged(sender As Object, e As EventArgs) Handles ToolStripTextBoxCurrentRecord.TextChanged
        ' Widens the box by 5 pixels per character plus 20, so "1001" gives a width of 40.
        ToolStripTextBoxCurrentRecord.Size = New Size(ToolStripTextBoxCurrentRecord.Text.Length * 5 + 20, ToolStripTextBoxCurrentRecord.Height)
    End Sub

#End Region

#Region "Search Bar Handling"

    ''' <summary>
    ''' Removes the placeholder before the first typed key lands, so typing replaces it.
    ''' </summary>
    Private Sub txtSearch_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If txtSearch.Text.Trim.ToLower = "search" Then
            txtSearch.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' SelectAll runs first, and then the toggle clears the placeholder text and switches to input
    ''' styling.
    ''' </summary>
    Private Sub txtSearch_MouseDown(sender As Object, e As MouseEventArgs) Handles txtSearch.MouseDown
        txtSearch.SelectAll()
        ToggleSearchBoxDisplay(txtSearch, True)
    End Sub

    Private Sub txtSearch_LostFocus(sender As Object, e As EventArgs) Handles txtSearch.LostFocus
        ToggleSearchBoxDisplay(txtSearch, True)
    End Sub

    ''' <summary>
    ''' When the box is emptied, the placeholder comes back selected, so the next keystroke replaces
    ''' it through KeyDown.
    ''' </summary>
    Private Sub txtSearch_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyUp
        If txtSearch.Text.Trim = "" Then
            txtSearch.Text = "Search"
            txtSearch.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Enter starts a new search from the first page. Setting Handled keeps the Enter character out
    ''' of the box.
    ''' </summary>
    Private Sub txtSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearch.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            m_iCurrentPage = 0
            LoadUserList()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Restores the placeholder and reloads the profile combo, which clears its selection, so both
    ''' filters are dropped before refetching page 0.
    ''' </summary>
    Private Sub btnSearchClr_Click(sender As System.Object, e As System.EventArgs) Handles btnSearchClr.Click
        ToggleSearchBoxDisplay(txtSearch, False)
        m_iCurrentPage = 0
        LoadUserProfilesCombo()
        LoadUserList()

    End Sub

    ''' <summary>
    ''' The page is not reset here, but LoadUserList itself resets to page 0 whenever the search
    ''' text differs from the last filter.
    ''' </summary>
    Private Sub btnSearchGo_Click(sender As System.Object, e As System.EventArgs) Handles btnSearchGo.Click

        LoadUserList()

    End Sub

    ''' <summary>
    ''' Here text equal to "search" in any letter case, once trimmed, counts as the placeholder.
    ''' </summary>
    Public Sub ToggleSearchBoxDisplay(txt As TextBox, bHasFocus As Boolean)
        If bHasFocus Then
            txt.ForeColor = Color.Black
            txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            If txt.Text.Trim.ToLower = "search" Then
                txt.Clear()
            End If
        Else
            txt.ForeColor = Color.DimGray
            txt.Text = "Search"
            txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        End If
    End Sub

    ''' <summary>
    ''' Builds a WHERE fragment over the u and up aliases that is passed as-is to GetUsers. Single
    ''' quotes are doubled so the text stays inside its quoted literal: O'Brien becomes LIKE
    ''' '%O''Brien%'. With a profile chosen, the result reads "(name/number clauses) AND (up.id=5)".
    ''' Profile id -1 adds no profile clause, and no filters at all give an empty string.
    ''' </summary>
    Private Function BuildFilterString()
        Dim sToReturn As String = ""
        If Not String.IsNullOrEmpty(txtSearch.Text) AndAlso txtSearch.Text <> "Search" Then
            Dim sSearch As String = txtSearch.Text.Replace("'", "''")
            sToReturn = "((u.first_name LIKE '%" & sSearch & "%') OR "
            sToReturn &= "(u.last_name LIKE '%" & sSearch & "%') OR "
            sToReturn &= "(u.employee_no LIKE '%" & sSearch & "%'))"
        End If

        If cboUserProfiles.SelectedIndex > -1 Then
            Dim upd As UserProfileData = cboUserProfiles.Items(cboUserProfiles.SelectedIndex)
            If Not upd Is Nothing AndAlso upd.id <> -1 Then
                If Not String.IsNullOrEmpty(sToReturn) Then sToReturn &= " AND "
                sToReturn &= "(up.id=" & upd.id & ")"
            End If
        End If

        Return sToReturn

    End Function

    Private Sub LoadUserProfilesCombo()
        ' Only the education child shows the profile selector. For any other child the combo stays
        ' empty, so its SelectedIndex is -1 and BuildFilterString adds no profile clause.
        If TypeOf m_ChildForm Is frmEducationEnroll Then

            pnlUserProfileSelection.Show()
            cboUserProfiles.Items.Clear()
            Dim serr As String = ""

            Try
                frmEnroll.FillComboBoxFromDataType(cboUserProfiles, modXPEModelDataTypes.ApplicationDataTypes.UserProfile, "deleted_at IS NULL AND can_login_handheld=0", -1, -1, "", serr)

            Catch ex As Exception
                MsgBox("Error Loading User Profiles:" & ex.Message)
            End Try
        Else
            pnlUserProfileSelection.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Zero-based page index, -1 before the first load. Values above 999999 mark a pending jump to
    ''' the last page.
    ''' </summary>
    Private m_iCurrentPage As Integer = -1
    ''' <summary>
    ''' Search text used for the previous fetch. A change in the text sends the next fetch back to
    ''' page 0.
    ''' </summary>
    Private m_sLastFilter As String = ""
    Private Sub LoadUserList(Optional iUserID As Integer = -1)
        ' The placeholder showing while the last filter is empty does not count as a new search,
        ' so the page is kept in that case.
        If m_sLastFilter.Trim <> txtSearch.Text.Trim And Not (txtSearch.Text.ToLower = "search" And m_sLastFilter = "") Then
            m_iCurrentPage = 0
        End If
        m_sLastFilter = txtSearch.Text
        Dim serr As String = ""
        Dim lUsers As List(Of UserData) = Nothing
        Dim iTotalRecords As Integer = 0
        Dim iOffset As Integer = -1
        ' For example, page 2 gives offset 2000. After Last from page 0 the page is 1000000 and
        ' the offset 1,000,000,000. That fetch serves to learn the total, and the check below then
        ' refetches the real last page.
        iOffset = m_iCurrentPage * ILIMIT
        Try
            Dim sFilter As String = BuildFilterString()
            lUsers = g_cXPEAPIService.GetUsers(ILIMIT, iOffset, iUserID, serr, sFilter, iTotalRecords, False)
        Catch ex As Exception
            serr = ex.Message
            Ralvaria.Utilities.Logging.DatabaseLogger.AddToDatabaseLog(ex.Message, Ralvaria.Utilities.Logging.LOG_TYPE.ERROR, Ralvaria.Utilities.Logging.LOG_SOURCE.CLIENT)
        End Try
        If serr <> "" Then MsgBox("Error Loading Users: " & serr)
        ' This runs even when the fetch failed. iTotalRecords then stays 0, so the toolbar is
        ' hidden and the list is emptied.
        UpdatePagination(iTotalRecords, ILIMIT)
        ' Last, or a deletion that empties the final page, moves the page back only once the count
        ' is known, so the page it moves to is fetched now.
        If m_iCurrentPage * ILIMIT < iOffset Then
            LoadUserList(iUserID)
            Exit Sub
        End If
        lstRecords.Items.Clear()
        If Not lUsers Is Nothing Then
            For Each uLoop As UserData In lUsers
                ' Each row shows "last, first" and carries the user id that the selection handler
                ' passes to the child.
                Dim iNewUser As New ItemWithID(uLoop.last_name & ", " & uLoop.first_name, uLoop.id)
                lstRecords.Items.Add(iNewUser)
            Next

        End If


    End Sub

    ''' <summary>
    ''' Unlike LoadUserList, this passes the page index rather than an offset, together with the new
    ''' user's ID. It does not reset the page on a filter change, and no second fetch follows the
    ''' pagination update.
    ''' </summary>
    Private Sub LoadUserListOnAdd(iUserID As Integer)
        Dim serr As String = ""
        Dim lUsers As List(Of UserData) = Nothing
        Dim iTotalRecords As Integer = 0
        Try
            Dim sFilter As String = BuildFilterString()
            lUsers = g_cXPEAPIService.GetUsersWithIncrement(iUserID, ILIMIT, m_iCurrentPage, sFilter, iTotalRecords, serr)
        Catch ex As Exception
            serr = ex.Message
            Ralvaria.Utilities.Logging.DatabaseLogger.AddToDatabaseLog(ex.Message, Ralvaria.Utilities.Logging.LOG_TYPE.ERROR, Ralvaria.Utilities.Logging.LOG_SOURCE.CLIENT)
        End Try
        If serr <> "" Then MsgBox("Error Loading Users: " & serr)
        UpdatePagination(iTotalRecords, ILIMIT)
        lstRecords.Items.Clear()
        If Not lUsers Is Nothing Then
            For Each uLoop As UserData In lUsers
                Dim iNewUser As New ItemWithID(uLoop.last_name & ", " & uLoop.first_name, uLoop.id)
                lstRecords.Items.Add(iNewUser)
            Next

        End If


    End Sub


    Private Sub UpdatePagination(RecordCount As Integer, ByRef iLimit As Integer, Optional iRecordSelect As Integer = -1)

        ' With fewer records than one page, the toolbar is hidden and the page index is left as it
        ' is. Exactly 1000 records still shows the toolbar.
        If RecordCount < iLimit Then
            tsPageNav.Hide()
            Exit Sub
        End If

        If m_iCurrentPage < 0 Then
            m_iCurrentPage = 0
        End If

        'invoked from last button click
        If m_iCurrentPage > 999999 Then
            ' Last sets the page past 999999, so the real last page is worked out here once the
            ' count is known. For 2500 records at 1000 a page, 2500 / 1000 + 1 = 3.5, and CInt
            ' rounds half to even, giving 4. The start row 4000 then exceeds the count, and the
            ' block below moves it back to page 2, which LoadUserList then fetches.
            m_iCurrentPage = CInt(RecordCount / iLimit + 1)
        End If

        ' For page 1 of 2500 records, the upper bound is 2000 and the start row is 1000. The bound
        ' is capped at the total, so the last page of 2500 shows 2500.
        Dim iUpperLimit As Long = (m_iCurrentPage + 1) * iLimit
        If iUpperLimit > RecordCount Then iUpperLimit = RecordCount
        Dim iStartRow As Integer = m_iCurrentPage * iLimit
        If iStartRow >= RecordCount Then 'in the event of deletion, the count of the total records and the last record count might coincide and 
            'cause the app to try to fit 101 users in the 100 user page... this should put it back to the beginning of the last page...
            m_iCurrentPage = RecordCount \ iLimit - 1
            If RecordCount Mod iLimit > 0 Then m_iCurrentPage += 1 'this corrects the error that comes from the single page with less users
            iStartRow = m_iCurrentPage * iLimit
        End If

        If m_iCurrentPage <= 0 Then
            ToolStripNavBack.Enabled = False
            ToolStripNavFirst.Enabled = False
        Else
            ToolStripNavBack.Enabled = True
            ToolStripNavFirst.Enabled = True
        End If

        ' Next and Last are disabled when this page reaches the total. For example, page 2 of 2500
        ' has its bound capped at 2500.
        If iUpperLimit >= RecordCount Then
            ToolStripNavNext.Enabled = False
            ToolStripNavLast.Enabled = False
        Else
            ToolStripNavNext.Enabled = True
            ToolStripNavLast.Enabled = True
        End If

        tsPageNav.Show()
        tsPageNav.Enabled = True
        ToolStripTextBoxCurrentRecord.Enabled = True

        ' The box shows the 1-based first row, and the label shows the range, as in "1001" and "
        ' to 2000 of 2500".
        ToolStripTextBoxCurrentRecord.Text = (iStartRow + 1).ToString
        ToolStripNavLabel.Text = " to " & iUpperLimit & " of " & RecordCount
    End Sub

    Private Sub txtSearch_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSearch.TextChanged

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Profile changes refetch at once, except during Load, when m_bLoading suppresses the fetch.
    ''' The page index is kept, because only a change in search text resets it.
    ''' </summary>
    Private Sub cboUserProfiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUserProfiles.SelectedIndexChanged
        If Not m_bLoading Then
            If cboUserProfiles.SelectedIndex > -1 Then
                Dim upd As UserProfileData = cboUserProfiles.Items(cboUserProfiles.SelectedIndex)
                If Not upd Is Nothing Then
                    LoadUserList()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each time the host is entered, the current page is refetched and the selection is kept by
    ''' its ID.
    ''' </summary>
    Private Sub frmHostUsers_Enter(sender As Object, e As EventArgs) Handles MyBase.Enter
        ChildformReloadUserList()
    End Sub

    ''' <summary>
    ''' The signature matches HandleSettingsChanged, so BeginInvoke can queue that method on the UI
    ''' thread.
    ''' </summary>
    Public Delegate Sub HandleSettingsChangedDelegate(ByVal settings As cSettingsVariables)

    Public Delegate Sub HandleUDFsChangedDelegate(ByVal lUDFs As List(Of UDFData))

End Class
