' Runs the guard client's session: after login it loads settings, user-defined field definitions
' and this machine's client reader identity from the API service, builds the docking host window,
' restores the saved dock layout and opens page forms on request. Each page form is created on
' first use and cached in a concurrent dictionary keyed by page; closing a form removes its entry,
' so the next request builds a new one. The load steps need a connected g_cXPEAPIService; without
' one each step fails, is retried and ends in a message. Logging out closes the cached forms, the
' service and the host, then shows the login form again; the layout is saved to My.Settings as XML
' whenever a page is shown. The module also holds small helpers for URL parameters, SQL search
' clauses and recent-time filters.
Imports System.Collections.Concurrent
Imports System.ServiceModel
Imports AForge.Video.DirectShow
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports System.Data
Imports System.Drawing.Imaging
Imports System.Math
Imports WeifenLuo.WinFormsUI.Docking
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.Authentication
Imports Ralvaria.Utilities
Imports Ralvaria.Forms
Imports XPressEntry

Module modGuard
    Private Delegate Sub ServerLogActivityDelegate(ByVal lstLM As List(Of Logging.LogEntry))
    ''' <summary>
    ''' Set while a logout or exit is in progress; closing handlers and the layout saver return
    ''' early while it is True.
    ''' </summary>
    Public g_bLoggingOut As Boolean = False
    Public g_bExitApp As Boolean = False
    ''' <summary>
    ''' Handed to each page form when it is created; replaced by a reload or by a settings event.
    ''' </summary>
    Private g_Settings As cSettingsVariables = Nothing
    ''' <summary>
    ''' Passed by reference to page forms; ReloadUDFData refills this list in place rather than
    ''' replacing it.
    ''' </summary>
    Public g_UDFs As List(Of UDFData) = Nothing
    ''' <summary>
    ''' Stays -1 until the service resolves this computer's client reader; ShowApplication treats
    ''' any value below 1 as a failure.
    ''' </summary>
    Private g_iClientReaderID As Integer = -1
    Private g_sClientReaderName As String = ""
    Public g_frmActivity As frmActivity = Nothing
    ''' <summary>
    ''' Pages the user may open, with bAllEnabled; both are filled in ShowApplication before the
    ''' layout is restored, because GetContentFromPersistString reads them.
    ''' </summary>
    Private lsEnabled As List(Of GUARD_PAGES) = Nothing
    Private bAllEnabled As Boolean

    ''' <summary>
    ''' Holds at most one open form per page; MakeSurePageGlobalsAreCreated adds entries and
    ''' GuardFormClosedEventHandler removes them.
    ''' </summary>
    Private lstForms As ConcurrentDictionary(Of GUARD_PAGES, Form) = New ConcurrentDictionary(Of GUARD_PAGES, Form)

    Public Function GetLocalizedResource(ByVal sInput As String) As String
        ' Before the login form exists there is nothing to look the resource up in, so the result
        ' is an empty string.
        If g_frmLogin IsNot Nothing Then
            Return g_frmLogin.GetLocalizedResource(sInput)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Creates the current UTC time with an unspecified kind for database inserts
    ''' </summary>
    ''' <returns></returns>
    Public Function UtcNowForDBInsert() As Date
        Dim d As Date = Date.UtcNow
        ' Rebuilding from Ticks keeps the UTC clock reading but drops the Utc kind.
        Dim databaseDateTime As DateTime = New DateTime(d.Ticks, DateTimeKind.Unspecified)
        Return databaseDateTime
    End Function

    ''' <summary>
    ''' Returns the value of parameter sSection, matched without regard to case, when it follows
    ''' "&amp;", "?" or "/"; returns "" when absent. For "a?id=42&amp;x=1" and "id", "?id=" is found
    ''' at 2, the start moves past "id=" to 6, the next "&amp;" is at 8, and Mid returns "42".
    ''' </summary>
    Public Function ParseURL(ByVal sURL As String, ByVal sSection As String) As String
        ParseURL = ""
        Dim iStart As Integer = 0
        Dim iStop As Integer = 0
        iStart = InStr(sURL, "&" & sSection & "=", CompareMethod.Text)
        If iStart <= 0 Then
            iStart = InStr(sURL, "?" & sSection & "=", CompareMethod.Text)
            If iStart <= 0 Then
                iStart = InStr(sURL, "/" & sSection & "=", CompareMethod.Text)
            End If
        End If
        If iStart > 0 Then
            ' InStr is 1-based and points at the delimiter, so the section length plus two skips
            ' the delimiter, the name and "=".
            iStart = iStart + (Len(sSection) + 2)
            iStop = InStr(iStart, sURL, "&", CompareMethod.Text)
            If iStop <= 0 Then
                ' When no "&" follows, the value runs to the end of the string.
                iStop = Len(sURL) + 1
            End If
            ParseURL = Mid(sURL, iStart, iStop - iStart)
        End If
    End Function

    ''' <summary>
    ''' Builds one parenthesised OR group per space-separated word and joins the groups with AND, so
    ''' every word must match at least one field. Fields {"first","u.last"} with "jo sm" give
    ''' ([first] LIKE '%jo%' OR u.last LIKE '%jo%') AND ([first] LIKE '%sm%' OR u.last LIKE '%sm%').
    ''' An empty term returns "".
    ''' </summary>
    Public Function CreateSqlWhereLike(sFields As List(Of String), sSearchTerm As String) As String
        CreateSqlWhereLike = ""
        If sSearchTerm <> "" Then
            ' Consecutive spaces yield empty words, and their group LIKE '%%' matches any non-null
            ' value.
            Dim sSearchFields = Split(sSearchTerm, " ")
            For Each sSearch In sSearchFields
                CreateSqlWhereLike &= "("
                For Each sf In sFields
                    ' A name containing a dot is written as given, such as a table-qualified
                    ' column; any other name is bracketed. Single quotes in the word are doubled.
                    If InStr(sf, ".") > 0 Then
                        CreateSqlWhereLike &= sf.Trim & " LIKE '%" & sSearch.Replace("'", "''") & "%' OR "
                    Else
                        CreateSqlWhereLike &= "[" & sf.Trim & "] LIKE '%" & sSearch.Replace("'", "''") & "%' OR "
                    End If
                Next
                ' The group is a lone "(" only when the field list is empty and nothing came
                ' before it; that parenthesis is dropped instead of being closed.
                If CreateSqlWhereLike.Length = 1 Then
                    CreateSqlWhereLike = ""
                Else
                    ' Drops the trailing " OR " and closes the group, then appends " AND " ahead
                    ' of the next word.
                    CreateSqlWhereLike = CreateSqlWhereLike.Substring(0, CreateSqlWhereLike.Length - " OR ".Length) & ") AND "
                End If
            Next
            ' Removes the " AND " left after the last group.
            CreateSqlWhereLike = CreateSqlWhereLike.Substring(0, CreateSqlWhereLike.Length - " AND ".Length)
        End If
    End Function


    Public Sub SetLoggedInInfo(ByRef ts As ToolStripMenuItem)
        Dim modeString = ""
        ' Edit rights are checked second, so a user with both gets "Editor Mode"; a user with
        ' neither gets no suffix.
        If LoggedInUser.CanView() Then modeString = " - Viewer Mode"
        If LoggedInUser.CanEdit() Then modeString = " - Editor Mode"
        LoggedInUser.IsAdmin()
        ts.Text = "User:" & LoggedInUser.GetName() & modeString
    End Sub

    ''' <summary>
    ''' Three outcomes: exit the app, log out, or cancel the close when both prompts are declined.
    ''' While a logout is in progress it returns without prompting and leaves the close alone.
    ''' </summary>
    Public Sub CheckToCloseApplication(ByRef e As FormClosingEventArgs)
        If g_bLoggingOut Then Return
        If MsgBox("Exit XPressEntry Client?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            g_bExitApp = True

            ' Set before closing the login form so the closes that follow skip these prompts.
            g_bLoggingOut = True
            g_frmLogin.Close()
            Return
        End If
        If MsgBox("Would you like to log out?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            LogOut()
            Return
        End If
        e.Cancel = True
    End Sub


    ''' <summary>
    ''' Log out the current user.
    ''' </summary>
    Public Sub LogOut()
        ' -1 means no one is logged in, so a second call does nothing.
        If (LoggedInUser.LoginID() = -1) Then Return

        ' Must be set before any form closes: the host's FormClosing handler then returns without
        ' prompting, and SavePanelLocationsToMySettings does not overwrite the saved layout with a
        ' half-closed one.
        g_bLoggingOut = True
        LoggedInUser.ClearLogin()

        ' Any failure while shutting the channel is ignored so the rest of the logout still runs.
        If g_cXPEAPIService IsNot Nothing Then
            Try
                g_cXPEAPIService.CloseChannel()
                g_cXPEAPIService.Dispose()
                g_cXPEAPIService = Nothing
            Catch ex As Exception

            End Try
        End If


        ' Keys on a ConcurrentDictionary is a snapshot, so entries removed by
        ' GuardFormClosedEventHandler while forms close here do not disturb the loop.
        For Each pg In lstForms.Keys
            Dim frm = lstForms(pg)
            ' Only forms that have been shown are closed; Clear below drops every entry, whether
            ' it was closed or not.
            If frm IsNot Nothing AndAlso frm.IsHandleCreated AndAlso frm.Visible Then
                frm.Close()
                frm.Dispose()
            End If
        Next

        lstForms.Clear()

        ' force main to close and be re-constructed
        If g_frmMDIHost IsNot Nothing AndAlso g_frmMDIHost.Visible Then
            ' Closing the host raises FormClosing, which returns at once because g_bLoggingOut is
            ' already True; the host is then disposed and cleared so ShowApplication builds a new
            ' one.
            g_frmMDIHost.Close()
            If g_frmMDIHost IsNot Nothing Then
                g_frmMDIHost.Dispose()
            End If
            g_frmMDIHost = Nothing
        End If


        g_frmLogin.ShowAfterLogout()

    End Sub


    ''' <summary>
    ''' Only forms created after this call receive the new object through
    ''' MakeSurePageGlobalsAreCreated.
    ''' </summary>
    Public Sub UpdateSettingsFromEvent(settings As cSettingsVariables)
        g_Settings = settings
    End Sub

    ''' <summary>
    ''' Returns False with sErr set when the service returns no settings or throws; g_Settings keeps
    ''' its previous value in both cases.
    ''' </summary>
    Private Function ReLoadSettingsVariables(ByRef sErr As String) As Boolean

        ReLoadSettingsVariables = True
        Dim sd As SettingsData = Nothing
        Try
            sd = g_cXPEAPIService.GetSettingsData()


            If sd Is Nothing Then
                sErr = "Settings object is empty"
                Return False
            End If
            g_Settings = sd.GetSettingsVariables()
            Return True
        Catch ex As Exception
            sErr = GetExceptionText(ex, 25)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Replaces the list reference, so forms built earlier keep the list they were given.
    ''' </summary>
    Public Sub UpdateUDFsFromEvent(UDFs As List(Of UDFData))
        g_UDFs = UDFs
    End Sub

    ''' <summary>
    ''' Loads non-deleted UDF definitions in display order. The existing list is cleared and
    ''' refilled in place, so forms that already hold it see the new contents.
    ''' </summary>
    Private Function ReloadUDFData(ByRef sErr As String) As Boolean
        ReloadUDFData = True

        Dim bds As List(Of BaseData) = Nothing
        Try
            bds = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.UDFDATA, " WHERE deleted_at IS NULL ", -1, 0, " display_index ASC ", sErr, "")
            If bds Is Nothing Then
                sErr = "Could not pull UDF Data: " & sErr
                Return False
            End If
            If g_UDFs Is Nothing Then g_UDFs = New List(Of UDFData)
            g_UDFs.Clear()
            For Each bd In bds
                g_UDFs.Add(CType(bd, UDFData))
            Next
            Return True
        Catch ex As Exception
            sErr = GetExceptionText(ex, 25)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Finds or registers this computer as a client reader under its machine name and device ID. On
    ''' failure sErr gets the bare exception message and the ID keeps its previous value.
    ''' </summary>
    Private Function ReloadClientReaderID(ByRef sErr As String) As Boolean
        ReloadClientReaderID = True
        Dim sReaderName As String = ""
        Try
            ' The last argument is filled with the reader name.
            g_iClientReaderID = g_cXPEAPIService.FindOrCreateClientReader(My.Computer.Name, DeviceManagement.GetDeviceId, sReaderName)
            g_sClientReaderName = sReaderName
            Return True
        Catch ex As Exception
            sErr = ex.Message

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no service is connected or the call throws; sErr is set only by the
    ''' service itself.
    ''' </summary>
    Public Function XPE_GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData)
        Try
            If g_cXPEAPIService Is Nothing Then Return Nothing
            Return g_cXPEAPIService.GetAllHandhelds(sErr)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function XPE_GetAllDoors(ByRef sErr As String) As List(Of DoorData)
        Try
            If g_cXPEAPIService Is Nothing Then Return Nothing
            Return g_cXPEAPIService.GetAllDoors(sErr)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns False when no service is connected or the call throws.
    ''' </summary>
    Public Function XPE_SendHandheldControlMessage(lstReaderIDs As List(Of Integer), iControlMessage As Integer, iUserID As Integer, sMsg As String) As Boolean
        Try
            If g_cXPEAPIService Is Nothing Then Return False
            Return g_cXPEAPIService.SendHandheldControlMessage(lstReaderIDs, iControlMessage, iUserID, sMsg)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans only the form's top-level controls and stops once both strips are found. Every form
    ''' except the host has them hidden, so a page docked in the host shows no menu or status bar of
    ''' its own.
    ''' </summary>
    Private Sub StripOutMenuStripAndStatusStrip(ByRef frm As Form)
        If frm Is Nothing Then Return
        Dim mnuMain As MenuStrip = Nothing
        Dim ssMain As StatusStrip = Nothing

        For Each ctrl As Control In frm.Controls
            If TypeOf (ctrl) Is MenuStrip Then
                mnuMain = CType(ctrl, MenuStrip)
            ElseIf TypeOf (ctrl) Is StatusStrip Then
                ssMain = CType(ctrl, StatusStrip)
            End If
            If ssMain IsNot Nothing AndAlso mnuMain IsNot Nothing Then Exit For
        Next
        If Not frm Is g_frmMDIHost Then
            If mnuMain IsNot Nothing Then mnuMain.Hide()
            If ssMain IsNot Nothing Then ssMain.Hide()
        End If
    End Sub

    ''' <summary>
    ''' A DockContent page is docked as a document tab in the host; any other form is not shown
    ''' here, and only the host is shown and brought to the front.
    ''' </summary>
    Private Sub SetMDIHostOrShowForm(ByRef frm As Form)
        If frm Is Nothing Then Return
        If frm IsNot g_frmMDIHost AndAlso TypeOf (frm) Is DockContent Then
            CType(frm, DockContent).Show(g_frmMDIHost.DockPanel1, DockState.Document)
        End If

        If Not g_frmMDIHost.Visible Then g_frmMDIHost.Show()
        g_frmMDIHost.BringToFront()
    End Sub

    Public Sub GuardFormClosingEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        CheckToCloseApplication(e)
    End Sub

    ''' <summary>
    ''' Removes whichever page entry holds the closed form, so the next request for that page
    ''' creates a new instance.
    ''' </summary>
    Private Sub GuardFormClosedEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        For Each pg In lstForms.Keys
            If lstForms(pg) Is sender Then
                lstForms.TryRemove(pg, CType(sender, Form))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Callback for DockPanel1.LoadFromXml: maps a saved persist string to the page form to
    ''' restore. It returns Nothing when the page is not enabled for the user or the string is not
    ''' recognised. It depends on lsEnabled and bAllEnabled, which ShowApplication sets just before
    ''' loading.
    ''' </summary>
    Private Function GetContentFromPersistString(ByVal persistString As String) As IDockContent
        Dim pg As DockContent = Nothing
        Dim prefix As String = "XPressEntryForms"
        If persistString.StartsWith(prefix & ".frmActivity") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.ACTIVITY)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.ACTIVITY)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmAlarms") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.ALARMS)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.ALARMS)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmEvents") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.EVENTS)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.EVENTS)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmGuard") Then
            ' Visitor and Issue Badges share frmGuard; its persist string ends with its editor.
            If persistString.EndsWith("frmEnroll") Then
                If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.ISSUE_BADGES)) Then
                    pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.ISSUE_BADGES)
                End If
            ElseIf (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.GUARD)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.GUARD)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmMuster") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.MUSTER)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.MUSTER)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmOccupancy") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.OCCUPANCY)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.OCCUPANCY)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmReaderStatus") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.READER_STATUS)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.READER_STATUS)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmHostUsers") OrElse persistString.StartsWith(GetType(frmHostUsers).FullName) Then
            If persistString.EndsWith("frmEducationEnroll") Then
                If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.EDU_ENROLL)) Then
                    pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.EDU_ENROLL)
                End If
            ElseIf persistString.EndsWith("frmEnroll") Then
                If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.HOSTED_ENROLL)) Then
                    pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.HOSTED_ENROLL)
                End If
            ElseIf persistString.EndsWith("frmBluvisionEnroll") Then
                If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.BLUVISION_ENROLL)) Then
                    pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.BLUVISION_ENROLL)
                End If
            Else
                If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.GUARD)) Then
                    pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.GUARD)
                End If
            End If
        ElseIf persistString.StartsWith(prefix & ".frmQuestionnaire") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.QUESTIONNAIRE)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.QUESTIONNAIRE)
            End If
        ElseIf persistString.StartsWith(prefix & ".frmAddEditInfo") Then
            If (bAllEnabled OrElse lsEnabled.Contains(GUARD_PAGES.ADDEDITINFO)) Then
                pg = MakeSurePageGlobalsAreCreated(GUARD_PAGES.ADDEDITINFO)
            End If
        End If
        Return pg
    End Function

    ''' <summary>
    ''' Returns the cached form for the page, or creates, registers and returns a new one. Pages
    ''' without a case here, such as MDI_HOST or SERVICE_SETUP, return Nothing and are never cached.
    ''' </summary>
    Private Function MakeSurePageGlobalsAreCreated(pg As GUARD_PAGES) As Form
        Dim frm As Form = Nothing
        ' Stays False when a cached form is reused, so a form is registered and has its handlers
        ' attached only once.
        Dim bAddToFormsCollection As Boolean 'used to add the form to the formsCollection after the switch statement
        Select Case pg
            Case GUARD_PAGES.ACTIVITY
                frm = GetExistingForm(GUARD_PAGES.ACTIVITY)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    Dim activity As New frmActivity(g_Settings, g_UDFs)

                    frm = activity
                    ' The activity page is also kept in g_frmActivity for code that needs it
                    ' directly.
                    g_frmActivity = activity
                End If
            Case GUARD_PAGES.ALARMS
                frm = GetExistingForm(GUARD_PAGES.ALARMS)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New XPressEntryForms.frmAlarms(g_cXPEAPIService, g_Settings, g_frmMDIHost)

                End If
                ' Runs for cached and new alarm forms alike, so every request resets the
                ' unacknowledged-only filter.
                If frm IsNot Nothing Then
                    CType(frm, XPressEntryForms.frmAlarms).SetUnacknowledgedOnly(True, False)
                End If

            Case GUARD_PAGES.HOSTED_ENROLL
                frm = GetExistingForm(GUARD_PAGES.HOSTED_ENROLL)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmHostUsers(g_Settings, g_UDFs, GUARD_PAGES.HOSTED_ENROLL)

                End If
            Case GUARD_PAGES.EDU_ENROLL
                frm = GetExistingForm(GUARD_PAGES.EDU_ENROLL)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmHostUsers(g_Settings, g_UDFs, GUARD_PAGES.EDU_ENROLL)
                End If
            Case GUARD_PAGES.BLUVISION_ENROLL
                frm = GetExistingForm(GUARD_PAGES.BLUVISION_ENROLL)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmHostUsers(g_Settings, g_UDFs, GUARD_PAGES.BLUVISION_ENROLL)
                End If
            Case GUARD_PAGES.MUSTER
                frm = GetExistingForm(GUARD_PAGES.MUSTER)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New XPressEntryForms.frmMuster(g_cXPEAPIService, g_Settings, g_iClientReaderID, g_sClientReaderName, Nothing, g_UDFs, My.Settings)
                End If

            Case GUARD_PAGES.OCCUPANCY
                frm = GetExistingForm(GUARD_PAGES.OCCUPANCY)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    Dim ofm As XPressEntryForms.frmOccupancy = New XPressEntryForms.frmOccupancy(g_cXPEAPIService, g_Settings, g_UDFs, My.Settings)
                    AddHandler ofm.GenerateLocalReport, AddressOf PrintLocalReport
                    frm = ofm
                End If

            Case GUARD_PAGES.READER_STATUS
                frm = GetExistingForm(GUARD_PAGES.READER_STATUS)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    Dim rsp As XPressEntryForms.frmReaderStatus = New XPressEntryForms.frmReaderStatus(g_cXPEAPIService, g_Settings)
                    ' Fills the form's own Switch View menu. Because the form is passed in, the
                    ' helper takes each item's icon from this form and creates no other pages.
                    AddMenuItemsForForm(GUARD_PAGES.READER_STATUS, rsp.SwitchViewToolStripMenuItem, rsp.StatusStrip1, rsp)
                    frm = rsp
                End If

            Case GUARD_PAGES.GUARD
                frm = GetExistingForm(GUARD_PAGES.GUARD)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmGuard(GUARD_PAGES.GUARD, g_Settings, g_UDFs)
                End If
            Case GUARD_PAGES.EVENTS
                frm = GetExistingForm(GUARD_PAGES.EVENTS)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmEvents(g_cXPEAPIService, g_Settings)
                End If

            Case GUARD_PAGES.ISSUE_BADGES
                frm = GetExistingForm(GUARD_PAGES.ISSUE_BADGES)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmGuard(GUARD_PAGES.ISSUE_BADGES, g_Settings, g_UDFs)
                End If
            Case GUARD_PAGES.QUESTIONNAIRE
                frm = GetExistingForm(GUARD_PAGES.QUESTIONNAIRE)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    frm = New frmQuestionnaire(g_cXPEAPIService, g_Settings)
                End If
            Case GUARD_PAGES.ADDEDITINFO
                frm = GetExistingForm(GUARD_PAGES.ADDEDITINFO)
                If frm Is Nothing Then
                    bAddToFormsCollection = True
                    Dim aei As XPressEntryForms.frmAddEditInfo = New XPressEntryForms.frmAddEditInfo(g_cXPEAPIService, g_Settings, g_iClientReaderID, g_sClientReaderName, Nothing, g_UDFs, My.Settings)
                    ' Hooks the form's error-close and history requests to this module's
                    ' CloseErrorMsg and ViewUserHistory.
                    AddHandler aei.CloseError, AddressOf CloseErrorMsg
                    AddHandler aei.ViewUserHistory, AddressOf ViewUserHistory
                    frm = aei
                End If
            Case Else
                frm = Nothing
        End Select
        If bAddToFormsCollection AndAlso frm IsNot Nothing Then
            ' Removing before adding keeps exactly one FormClosed subscription per form.
            StripOutMenuStripAndStatusStrip(frm)
            RemoveHandler frm.FormClosed, AddressOf GuardFormClosedEventHandler
            AddHandler frm.FormClosed, AddressOf GuardFormClosedEventHandler
            lstForms(pg) = frm
        End If

        Return frm
    End Function


    Public Sub DisplayError(sMsg As String)
        If g_frmMDIHost IsNot Nothing Then
            g_frmMDIHost.OpenErrorMsg(sMsg, Logging.LOG_TYPE.ERROR)
        End If
    End Sub

    ''' <summary>
    ''' Clears the host's error text as well as closing the message panel.
    ''' </summary>
    Public Sub CloseErrorMsg()
        If g_frmMDIHost IsNot Nothing Then
            g_frmMDIHost.rtbErrorMessage.Text = ""
            g_frmMDIHost.CloseErrorMsg()
        End If
    End Sub

    Public Sub EditUserFromMuster(ud As UserData)

    End Sub

    ''' <summary>
    ''' Opens or docks the activity page first so the cached form exists, then filters it to the
    ''' given user.
    ''' </summary>
    Public Sub ViewUserHistory(userId As Integer)
        ShowForm(GUARD_PAGES.ACTIVITY)
        Dim frm As Form = GetExistingForm(GUARD_PAGES.ACTIVITY)
        If frm IsNot Nothing Then
            If TypeOf frm Is frmActivity Then
                CType(frm, frmActivity).FilterByUser(userId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the page has no open form; it never creates one.
    ''' </summary>
    Public Function GetExistingForm(pg As GUARD_PAGES) As Form
        If lstForms.ContainsKey(pg) Then
            Return lstForms(pg)
        End If
        Return Nothing
    End Function
    Public Sub ShowForm(pg As GUARD_PAGES)
        ' For SERVICE_SETUP this returns Nothing, since that page has no case in
        ' MakeSurePageGlobalsAreCreated.
        Dim frm As Form = MakeSurePageGlobalsAreCreated(pg)


        If pg = GUARD_PAGES.SERVICE_SETUP Then
            ' The layout is saved before LogOut because the save returns early once g_bLoggingOut
            ' is set.
            SavePanelLocationsToMySettings()
            LogOut()
            ' The setup form lives outside the page cache and survives logout.
            If g_frmServiceSetup Is Nothing Then g_frmServiceSetup = New frmServiceSetup
            frm = g_frmServiceSetup
            If g_frmServiceSetup.Visible Then
                g_frmServiceSetup.BringToFront()
            Else
                g_frmServiceSetup.Show()
            End If
            Return
        End If

        SetMDIHostOrShowForm(frm)
        If pg <> GUARD_PAGES.SERVICE_SETUP Then
            ' Every page shown through here updates the saved layout, so the next login restores
            ' it.
            SavePanelLocationsToMySettings()
        End If
    End Sub

    ''' <summary>
    ''' Serialises the host's dock layout as UTF-8 XML into FormLocations. Nothing is saved during
    ''' logout or before the host exists.
    ''' </summary>
    Public Sub SavePanelLocationsToMySettings()
        If g_bLoggingOut Then Return
        If g_frmMDIHost Is Nothing Then Return
        Dim sPanelString As String = ""

        Using ms As New MemoryStream
            g_frmMDIHost.DockPanel1.SaveAsXml(ms, Encoding.UTF8)
            ' SaveAsXml leaves the stream at its end, so it is rewound before being read back.
            ms.Position = 0
            Using reader As New StreamReader(ms)
                sPanelString = reader.ReadToEnd()
            End Using
        End Using

        My.Settings.FormLocations = sPanelString

        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' With no form passed, the target page is created, and so cached, just to take its icon. Each
    ''' item is inserted at the top, so the last item added appears first: Add/Edit Info above
    ''' Occupancy, with Events last.
    ''' </summary>
    Private Sub AddMenuItemsForFormHelper(gp As GUARD_PAGES, txt As String, mnuParent As ToolStripMenuItem, ss As StatusStrip, frm As Form)
        Dim img As Image = Nothing
        If frm Is Nothing Then
            frm = MakeSurePageGlobalsAreCreated(gp)
        End If
        If frm IsNot Nothing AndAlso frm.Icon IsNot Nothing Then
            img = frm.Icon.ToBitmap()
        End If
        Dim tsm As New ToolStripMenuItem
        tsm.Image = img
        tsm.Text = txt
        mnuParent.DropDownItems.Insert(0, tsm)
        ' The lambda captures gp, so each item opens its own page.
        AddHandler tsm.Click, Sub() ShowForm(gp)
    End Sub

    ''' <summary>
    ''' Adds one menu item per enabled page except gp itself, so a page's menu does not list that
    ''' page. The host passes MDI_HOST and no form, so every enabled page is created to supply its
    ''' icon.
    ''' </summary>
    Public Sub AddMenuItemsForForm(gp As GUARD_PAGES, mnuParent As ToolStripMenuItem, ss As StatusStrip, frm As Form)
        If mnuParent Is Nothing Then Return

        ' These locals hide the module fields of the same names, so this call does not change what
        ' GetContentFromPersistString sees.
        Dim bAllEnabled As Boolean = True
        Dim lsEnabled As List(Of GUARD_PAGES) = modGuardSharedEnums.GetEnabledListFromSettings(bAllEnabled, LoggedInUser.GetEnabledPages)

        If gp <> GUARD_PAGES.EVENTS AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.EVENTS)) Then AddMenuItemsForFormHelper(GUARD_PAGES.EVENTS, "Events", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.QUESTIONNAIRE AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.QUESTIONNAIRE)) Then AddMenuItemsForFormHelper(GUARD_PAGES.QUESTIONNAIRE, "Questionnaire", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.ALARMS AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.ALARMS)) Then AddMenuItemsForFormHelper(GUARD_PAGES.ALARMS, "Alarms", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.MUSTER AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.MUSTER)) Then AddMenuItemsForFormHelper(GUARD_PAGES.MUSTER, "Muster", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.GUARD AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.GUARD)) Then AddMenuItemsForFormHelper(GUARD_PAGES.GUARD, "Visitor", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.ISSUE_BADGES AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.ISSUE_BADGES)) Then AddMenuItemsForFormHelper(GUARD_PAGES.ISSUE_BADGES, "Issue Badges", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.HOSTED_ENROLL AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.HOSTED_ENROLL)) Then AddMenuItemsForFormHelper(GUARD_PAGES.HOSTED_ENROLL, "Enroll", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.BLUVISION_ENROLL AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.BLUVISION_ENROLL)) Then AddMenuItemsForFormHelper(GUARD_PAGES.BLUVISION_ENROLL, "Bluvision Enroll", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.EDU_ENROLL AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.EDU_ENROLL)) Then AddMenuItemsForFormHelper(GUARD_PAGES.EDU_ENROLL, "Edu Enroll", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.ACTIVITY AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.ACTIVITY)) Then AddMenuItemsForFormHelper(GUARD_PAGES.ACTIVITY, "Activity", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.READER_STATUS AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.READER_STATUS)) Then AddMenuItemsForFormHelper(GUARD_PAGES.READER_STATUS, "Reader Status", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.OCCUPANCY AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.OCCUPANCY)) Then AddMenuItemsForFormHelper(GUARD_PAGES.OCCUPANCY, "Occupancy", mnuParent, ss, frm)
        If gp <> GUARD_PAGES.ADDEDITINFO AndAlso (bAllEnabled Or lsEnabled.Contains(GUARD_PAGES.ADDEDITINFO)) Then AddMenuItemsForFormHelper(GUARD_PAGES.ADDEDITINFO, "Add/Edit Info", mnuParent, ss, frm)

        ' With no enabled pages the empty menu is taken off its parent strip.
        If mnuParent.DropDownItems.Count = 0 Then
            ' if the parent has 0 children then remove the parent
            Dim tscp = mnuParent.GetCurrentParent
            If tscp.Items.Contains(mnuParent) Then
                tscp.Items.Remove(mnuParent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads settings, UDFs and the client reader ID with up to three tries each, 500 ms apart, on
    ''' the calling thread. It then builds or reuses the host, restores the saved layout and shows
    ''' the host.
    ''' </summary>
    Public Sub ShowApplication()
        Dim sErr As String = ""
        Dim iAttempts As Integer = 0
        While iAttempts < 3
            If ReLoadSettingsVariables(sErr) Then Exit While
            iAttempts += 1
            Threading.Thread.Sleep(500)
        End While
        ' Checks the field, not the load result, so settings from an earlier load or event still
        ' let startup continue after three failures.
        If g_Settings Is Nothing Then
            MsgBox("Failed to load settings data. Closing form." & vbCrLf & sErr)
            Return
        End If
        iAttempts = 0
        While iAttempts < 3
            If ReloadUDFData(sErr) Then Exit While
            iAttempts += 1
            Threading.Thread.Sleep(500)
        End While
        If g_UDFs Is Nothing Then
            MsgBox("Failed to load UDFs. Closing form")
            Return
        End If
        iAttempts = 0
        While iAttempts < 3
            If ReloadClientReaderID(sErr) Then Exit While
            iAttempts += 1
            Threading.Thread.Sleep(500)
        End While
        ' A missing reader ID only warns; startup goes on.
        If g_iClientReaderID < 1 Then
            MsgBox("Failed to load Client Reader ID: " & sErr)
        End If
        ' Cleared so layout saving and close prompts work again for this session.
        g_bLoggingOut = False
        Dim loadFirstScreen As Boolean = True
        If g_frmMDIHost Is Nothing Then

            ' Built only once per login; LogOut disposes it and sets it to Nothing.
            g_frmMDIHost = New frmMDIHost
            g_frmMDIHost.DockPanel1.Show()

            AddHandler g_frmMDIHost.FormClosing, AddressOf GuardFormClosingEventHandler
            AddMenuItemsForForm(GUARD_PAGES.MDI_HOST, g_frmMDIHost.SwitchViewToolStripMenuItem, g_frmMDIHost.StatusStrip1, Nothing)
        End If

        Try
            Dim sPanelString As String = My.Settings.FormLocations

            ' Must run before LoadFromXml, whose callback reads these fields.
            lsEnabled = modGuardSharedEnums.GetEnabledListFromSettings(bAllEnabled, LoggedInUser.GetEnabledPages)

            If Not String.IsNullOrEmpty(sPanelString) Then
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(sPanelString)
                Using ms As New MemoryStream(byteArray)
                    ' Setting DockPanel to Nothing removes a content from Contents, so index 0 is
                    ' taken until the list is empty; LoadFromXml then starts from an empty panel.
                    While g_frmMDIHost.DockPanel1.Contents.Count > 0
                        CType(g_frmMDIHost.DockPanel1.Contents(0), DockContent).DockPanel = Nothing
                    End While
                    g_frmMDIHost.DockPanel1.LoadFromXml(ms, AddressOf GetContentFromPersistString)

                End Using

            End If

        Catch ex As Exception
            MsgBox("Error Loading Dock Content: " & GetExceptionText(ex, 25))
        End Try

        ' Any restored content means the user already has a layout, so the startup page is not
        ' opened.
        For Each dc As DockContent In g_frmMDIHost.DockPanel1.Contents
            dc.CloseButton = Not LoggedInUser.IsLayoutLocked()
            dc.CloseButtonVisible = Not LoggedInUser.IsLayoutLocked()
            loadFirstScreen = False
        Next
        ' DockPanelSuite refuses end-user docking under Mono, so there it stays off.
        g_frmMDIHost.DockPanel1.AllowEndUserDocking = Not LoggedInUser.IsLayoutLocked AndAlso Not Win32Helper.IsRunningOnMono

        ' The startup page is docked before the window is first shown, as a restored layout is;
        ' docked into the window just shown, the editor's anchored fields are laid out wrong.
        If loadFirstScreen Then
            ShowForm(CType(LoggedInUser.GetStartupPage, GUARD_PAGES))
        End If

        If Not g_frmMDIHost.Visible Then g_frmMDIHost.Show()
        g_frmMDIHost.BringToFront()

        UpdateServiceStatus(True, modXPEDataTypes.CONNECTION_STATUS.CONNECTED, "")
    End Sub
    ''' <summary>
    ''' Values 0 to 6 match the positions of the recent-time filter combo box items.
    ''' </summary>
    Public Enum RECENT_FILTER_TIME
        FIVEMINS
        FIFTEENMINS
        ONEHOUR
        FOURHOURS
        TWELVEHOURS
        ONEDAY
        SEVENDAYS
    End Enum

    Public Enum LAYOUT_STYLE
        SEPARATE_WINDOWS
        MDI_FORM
        NET_IDE_STYLE
    End Enum

    ''' <summary>
    ''' Any index outside the enum gives "Day".
    ''' </summary>
    Public Function GetNameFromCboFilterIndex(iIndex As Integer) As String
        Dim sText As String = ""
        Select Case iIndex
            Case RECENT_FILTER_TIME.FIVEMINS
                sText = "5 Minutes"
            Case RECENT_FILTER_TIME.FIFTEENMINS
                sText = "15 Minutes"
            Case RECENT_FILTER_TIME.ONEHOUR
                sText = "1 Hour"
            Case RECENT_FILTER_TIME.FOURHOURS
                sText = "4 Hours"
            Case RECENT_FILTER_TIME.TWELVEHOURS
                sText = "12 Hours"
            Case RECENT_FILTER_TIME.ONEDAY
                sText = "1 Day"
            Case RECENT_FILTER_TIME.SEVENDAYS
                sText = "7 Days"
            Case Else
                sText = "Day"
        End Select
        Return sText
    End Function
    ''' <summary>
    ''' Returns local time minus the chosen span; index 2 gives one hour before Now. Any unknown
    ''' index falls back to one day.
    ''' </summary>
    Public Function ConvertCboFilterIndexToDate(ByVal iIndex As Integer) As Date
        Select Case iIndex
            Case RECENT_FILTER_TIME.FIVEMINS
                Return DateAdd(DateInterval.Minute, -5, Now)
            Case RECENT_FILTER_TIME.FIFTEENMINS
                Return DateAdd(DateInterval.Minute, -15, Now)
            Case RECENT_FILTER_TIME.ONEHOUR
                Return DateAdd(DateInterval.Hour, -1, Now)
            Case RECENT_FILTER_TIME.FOURHOURS
                Return DateAdd(DateInterval.Hour, -4, Now)
            Case RECENT_FILTER_TIME.TWELVEHOURS
                Return DateAdd(DateInterval.Hour, -12, Now)
            Case RECENT_FILTER_TIME.ONEDAY
                Return DateAdd(DateInterval.Day, -1, Now)
            Case RECENT_FILTER_TIME.SEVENDAYS
                Return DateAdd(DateInterval.Day, -7, Now)
        End Select
        Return DateAdd(DateInterval.Day, -1, Now)
    End Function

    ''' <summary>
    ''' List item that carries a reader's ReaderData along with the display text and ID held by
    ''' ItemWithID.
    ''' </summary>
    Public Class ItemWithIDAndReaderDataRow
        Inherits ItemWithID
        Public rdrData As ReaderData

        Public Sub New(ByVal sValue As String, ByVal iID As Integer, DR As ReaderData)
            MyBase.New(sValue, iID)
            rdrData = DR
        End Sub
    End Class


End Module
