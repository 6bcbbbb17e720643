Imports System.IO
Imports XPressEntryAPIServiceInterface

''' <summary>Rows another program writes reach the open pages through the service's poll and the relays.</summary>
Public Class ServiceEventTests
    Implements IDisposable

    ''' <summary>
    ''' These tests sign in through LogIn only when they need the main window. One test builds its
    ''' own service object instead.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
    End Sub

    ''' <summary>Signs in with the pages these tests open enabled, on the Activity page, with two users.</summary>
    Private Sub LogIn()
        env.ReadyFirstLogin()
        ' The users inserted here become ids 1 (Jane Doe) and 2 (Al Brown), the ids the activity
        ' rows and assertions refer to.
        env.Sql("UPDATE logins SET enabled_pages = '0,2,10,11', startup_page = 0")
        env.Sql("INSERT INTO users (first_name, last_name, telephone) VALUES ('Jane', 'Doe', '555-1'), ('Al', 'Brown', '555-2')")
        env.LogIn("admin", "Secret1!")
    End Sub

    ''' <summary>One poll on another thread, as the timer does it, then what it queued for the window.</summary>
    Private Sub Poll()
        ' Wait blocks until the poll finishes on a pool thread. DoEvents then runs whatever the
        ' poll posted to the UI thread, so the lists are up to date when asserted.
        Threading.Tasks.Task.Run(Sub() g_cXPEAPIService.Poll()).Wait()
        Application.DoEvents()
    End Sub

    Private Function Page(Of T As Form)(pg As GUARD_PAGES) As T
        ' ShowForm opens the page or brings it forward. GetExistingForm then returns that
        ' instance, cast to the type the test expects.
        ShowForm(pg)
        Return CType(modGuard.GetExistingForm(pg), T)
    End Function

    ''' <summary>Each row's texts joined by "|", after the first column (the time) unless iSkip is 0.</summary>
    Private Function Rows(lv As ListView, Optional iSkip As Integer = 1) As String()
        ' Skip(iSkip) drops the leading subitems. Passing 0 keeps every column, which the test
        ' uses for the info list.
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(iSkip).Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub ActivityArrivesOnTheActivityPageWithinTheRecentTime()
        ' A three-day-old row is inserted before sign-in. The default "1 Day" filter hides it, and
        ' choosing seven days shows both rows, newest first.
        env.Sql("INSERT INTO activity (timestamp, user_id, reader_name, description) VALUES (datetime('now', '-3 days'), 2, 'Dock', 'Old')")
        LogIn()
        Dim frm = Page(Of frmActivity)(GUARD_PAGES.ACTIVITY)
        Assert.Same(frm, g_frmMDIHost.DockPanel1.ActiveDocument)
        Assert.Equal("1 Day", frm.cboRecent.Text)
        Assert.Empty(Rows(frm.lvActivity))

        ' Activity written after sign-in appears only after a poll, with the name shown as "Last,
        ' First".
        env.Sql("INSERT INTO activity (timestamp, user_id, reader_name, description) VALUES (datetime('now'), 1, 'Lobby', 'Granted')")
        Poll()
        Assert.Equal({"Doe, Jane|Lobby|Granted"}, Rows(frm.lvActivity))
        frm.cboRecent.SelectedIndex = RECENT_FILTER_TIME.SEVENDAYS
        Assert.Equal({"Doe, Jane|Lobby|Granted", "Brown, Al|Dock|Old"}, Rows(frm.lvActivity))
    End Sub

    <Fact>
    Public Sub EventsAndTheSelectedEventsActivityFollowTheService()
        LogIn()
        Dim frm = Page(Of frmEvents)(GUARD_PAGES.EVENTS)
        env.Sql("INSERT INTO events (name, timestamp) VALUES ('Fire drill', datetime('now'))")
        Poll()
        frm.lvEvents.Items(0).Selected = True
        ' The selected event filters lvActivity to its event_id, so the -1 row stays out. Renaming
        ' the event must keep its selection, and soft-deleting it empties both lists.
        env.Sql("INSERT INTO activity (timestamp, user_id, reader_name, description, event_id) VALUES (datetime('now'), 1, 'Yard', 'Mustered', 1), (datetime('now'), 2, 'Lobby', 'Granted', -1)")
        env.Sql("UPDATE events SET name = 'Fire drill north' WHERE id = 1")
        Poll()
        Assert.Equal({"Fire drill north"}, frm.lvEvents.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Assert.True(frm.lvEvents.Items(0).Selected)
        Assert.Equal({"Doe, Jane|Yard|Mustered"}, Rows(frm.lvActivity))
        env.Sql("UPDATE events SET deleted_at = datetime('now') WHERE id = 1")
        Poll()
        Assert.Empty(frm.lvEvents.Items)
        Assert.Empty(Rows(frm.lvActivity))
    End Sub

    <Fact>
    Public Sub QuestionnaireAnswersArriveOnTheQuestionnairePage()
        LogIn()
        Dim frm = Page(Of frmQuestionnaire)(GUARD_PAGES.QUESTIONNAIRE)
        env.Sql("INSERT INTO questionnaire_answers (timestamp, user_id, reader_name, question, answer) VALUES (datetime('now'), 2, 'Handheld 1', 'Symptoms?', 'No')")
        Poll()
        Assert.Equal({"Brown, Al|Handheld 1|Symptoms?|No"}, Rows(frm.lvAnswers))
    End Sub

    <Fact>
    Public Sub AddEditInfoFollowsTheUserAndOpensItsHistory()
        env.Sql("INSERT INTO activity (timestamp, user_id, reader_name, description) VALUES (datetime('now'), 1, 'Lobby', 'Jane in'), (datetime('now'), 2, 'Dock', 'Al in')")
        LogIn()
        Dim frm = Page(Of frmAddEditInfo)(GUARD_PAGES.ADDEDITINFO)
        ' Searching "do" matches only Jane Doe. Selecting a user must also hide an earlier error
        ' panel.
        frm.txtSearch.Text = "do"
        Assert.Equal({"Doe, Jane"}, frm.lstUsers.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
        DisplayError("an earlier error")
        frm.lstUsers.SelectedIndex = 0
        Assert.False(g_frmMDIHost.pnlError.Visible)

        env.Sql("UPDATE users SET telephone = '555-9' WHERE id = 1")
        Poll()
        Assert.Contains("Telephone|555-9", Rows(frm.lvInfo, 0))
        ' The history button activates the Activity page in its pane, filtered to the selected
        ' user. Soft-deleting that user then clears both the user list and the info list.
        frm.btnViewUserHistory.PerformClick()
        Dim activity = CType(modGuard.GetExistingForm(GUARD_PAGES.ACTIVITY), frmActivity)
        Assert.Same(activity, activity.Pane.ActiveContent)
        Assert.Equal({"Doe, Jane|Lobby|Jane in"}, Rows(activity.lvActivity))

        env.Sql("UPDATE users SET deleted_at = datetime('now') WHERE id = 1")
        Poll()
        Assert.Empty(frm.lstUsers.Items)
        Assert.Empty(Rows(frm.lvInfo))
    End Sub

    <Fact>
    Public Sub ASavedSettingAndAChangedUDFReachTheOpenPages()
        env.Sql("INSERT INTO udfs (name) VALUES ('Department')")
        env.Sql("INSERT INTO users_udfs (udf_id, user_id, value) VALUES (1, 1, 'Security')")
        LogIn()
        Dim activity = Page(Of frmActivity)(GUARD_PAGES.ACTIVITY), events = Page(Of frmEvents)(GUARD_PAGES.EVENTS)
        Dim answers = Page(Of frmQuestionnaire)(GUARD_PAGES.QUESTIONNAIRE), info = Page(Of frmAddEditInfo)(GUARD_PAGES.ADDEDITINFO)
        Dim muster = Page(Of frmMuster)(GUARD_PAGES.MUSTER)
        ' After the poll, the NCLastName setting renames column 1 on all three lists, and the UDF
        ' rename appears as row 5 of lvInfo. TileImageSize resizes the shared image list that the
        ' muster view still uses.
        info.lstUsers.SelectedIndex = 1
        env.Sql("UPDATE settings SET NCLastName = 'Surname', TileImageSize = 96")
        env.Sql("UPDATE udfs SET name = 'Dept'")
        Poll()
        For Each lv In {activity.lvActivity, events.lvActivity, answers.lvAnswers}
            Assert.Equal("Surname, First Name", lv.Columns(1).Text)
        Next
        Assert.Equal({"First Name", "Surname", "Dept"}, {0, 1, 5}.Select(Function(i) info.lvInfo.Items(i).Text).ToArray())
        Assert.Equal(New Size(96, 96), XPressEntryForms.cSharedClientHelpers.SharedClientImageList.ImageSize)
        Assert.Same(XPressEntryForms.cSharedClientHelpers.SharedClientImageList, muster.lvMuster.LargeImageList)
    End Sub

    <Fact>
    Public Sub ThePollRaisesWhatChangedSinceTheLastPollOnce()
        env.Sql("INSERT INTO users (first_name) VALUES ('A'), ('B')")
        env.Sql("INSERT INTO activity (user_id) VALUES (1)")
        Dim raised As New List(Of String)
        ' A separate service object is used here rather than g_cXPEAPIService. The first Poll only
        ' takes a baseline, so rows that already existed raise nothing.
        Using svc As New cXPressEntryAPIServiceInterface("localhost", Nothing, "", False, "", True, Nothing)
            AddHandler svc.ActivityCreated, Sub(l) raised.AddRange(l.Select(Function(a) "activity " & a.id))
            AddHandler svc.DataObjectsChanged, Sub(l) raised.AddRange(l.Select(Function(b) "changed " & b.GetType().Name & " " & b.id))
            AddHandler svc.DataObjectsDeleted, Sub(l) raised.AddRange(l.Select(Function(b) "deleted " & b.GetType().Name & " " & b.id))
            AddHandler svc.OnEventModified, Sub(i) raised.Add("event " & i)
            AddHandler svc.OnSettingsSaved, Sub(s) raised.Add("settings " & String.Join(",", s.GetChangedSettings().Keys))
            svc.Poll()
            Assert.Empty(raised)

            env.Sql("INSERT INTO activity (user_id) VALUES (2)")
            env.Sql("UPDATE users SET first_name = 'Ann' WHERE id = 1")
            env.Sql("UPDATE users SET deleted_at = datetime('now') WHERE id = 2")
            env.Sql("INSERT INTO events (name) VALUES ('Drill')")
            env.Sql("UPDATE settings SET AutoPrintOnEnroll = 1")
            ' Two polls run, yet each change is raised once, in this order: settings, events,
            ' changes, deletions, activity. Only the changed setting key is reported.
            svc.Poll()
            svc.Poll()
            Assert.Equal({"settings AutoPrintOnEnroll", "event 1", "changed UserData 1", "deleted UserData 2", "activity 2"}, raised)
        End Using
    End Sub

    <Fact>
    Public Sub TheDatabaseLostAndFoundAgainShowsInTheMainWindow()
        LogIn()
        Dim sPath = XPEDatabase.DatabasePath()
        ' Moving the database away makes the poll show the missing path in both the status bar and
        ' the error box. Moving it back and polling restores "Status: connected".
        File.Move(sPath, sPath & ".away")
        Poll()
        Assert.Equal("Status: not connected - The service's database is missing: " & sPath, g_frmMDIHost.tsslStatus.Text)
        Assert.Equal("The service's database is missing: " & sPath, g_frmMDIHost.rtbErrorMessage.Text)
        File.Move(sPath & ".away", sPath)
        Poll()
        Assert.Equal("Status: connected", g_frmMDIHost.tsslStatus.Text)
    End Sub
End Class
