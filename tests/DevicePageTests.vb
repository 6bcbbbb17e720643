Imports System.IO
Imports XPressEntryAPIServiceInterface

''' <summary>The Alarms, Muster, Occupancy and Reader Status pages, fed by the service's poll.</summary>
Public Class DevicePageTests
    Implements IDisposable

    ''' <summary>
    ''' Each test builds its own TestEnvironment and disposes it in Dispose, so seeded rows do not
    ''' carry over from one test to the next.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment

    ''' <summary>
    ''' With an infinite interval the poll timer never fires, so pages change only when a test calls
    ''' Open or Poll. The zones are inserted in this order, and the tests refer to Lobby as zone 1
    ''' and Yard as zone 2.
    ''' </summary>
    Public Sub New()
        ' The tests poll by hand; the timer never fires.
        cXPressEntryAPIServiceInterface.PollIntervalMs = Threading.Timeout.Infinite
        env.ReadyFirstLogin()
        env.Sql("INSERT INTO zones (name) VALUES ('Lobby'), ('Yard')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
        ' PollIntervalMs is shared static state, so it is set back here after each test; otherwise
        ' the next test would inherit the infinite interval.
        cXPressEntryAPIServiceInterface.PollIntervalMs = 1000
    End Sub

    ''' <summary>Signs in, opens the page from the menu's call and takes the poll's baseline.</summary>
    Private Function Open(pg As GUARD_PAGES) As Form
        env.LogIn("admin", "Secret1!")
        ShowForm(pg)
        ' This poll runs before the test makes any changes, so the next Poll reports only the rows
        ' added or changed after the page opened.
        g_cXPEAPIService.Poll()
        Return GetExistingForm(pg)
    End Function

    Private Sub Poll()
        g_cXPEAPIService.Poll()
        ' Pumps the message queue after polling, so work the pages hand to the UI thread runs
        ' before the test's assertions.
        Application.DoEvents()
    End Sub

    ''' <summary>Each row's texts in the columns given (all when none), joined by "|".</summary>
    Private Shared Function Rows(lv As ListView, ParamArray aiCols As Integer()) As String()
        ' The indexed Where keeps each subitem's position, and column 0 is the item's own text. An
        ' item with texts "x", "Zone", "Zone overflow", "No" read with columns 1, 2, 3 gives
        ' "Zone|Zone overflow|No".
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).
            Where(Function(s, n) aiCols.Length = 0 OrElse aiCols.Contains(n)).Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub NewAlarmsArriveChangedOnesUpdateAndTheMainWindowPopsUpTheirCount()
        ' The first assertion shows source type 3 listed as "Zone".
        env.Sql("INSERT INTO alarms (timestamp, alarm_source_type, description) VALUES ('2024-05-01 08:00:00', 3, 'Zone overflow')")
        Dim frm = CType(Open(GUARD_PAGES.ALARMS), frmAlarms)
        Assert.Equal({"Zone|Zone overflow|No"}, Rows(frm.lvAlarms, 1, 2, 3))

        env.Sql("INSERT INTO alarms (timestamp, alarm_source_type, description) VALUES ('2024-05-01 09:00:00', 1, 'Door forced'), ('2024-05-01 09:01:00', 2, 'Tamper')")
        Poll()
        ' The two new alarms are listed above the old one, newest timestamp first.
        Assert.Equal({"Reader|Tamper|No", "Door|Door forced|No", "Zone|Zone overflow|No"}, Rows(frm.lvAlarms, 1, 2, 3))
        ' Single fails unless exactly one open form has the title "New Alarms".
        Dim popup = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "New Alarms")
        Assert.True(popup.Visible)
        ' The popup counts only the alarms new in this poll, one line per source, so the baseline
        ' Zone alarm is not counted.
        Assert.EndsWith("New Alarm Count: " & vbCrLf & "Door (1)" & vbCrLf & "Reader (1)", popup.Controls(0).Text)

        env.Sql("UPDATE alarms SET acknowledged = 1 WHERE description = 'Door forced'")
        env.Sql("UPDATE alarms SET description = 'Zone full' WHERE id = 1")
        Poll()
        ' The acknowledged alarm leaves the list because the page shows only unacknowledged alarms
        ' by default. The renamed alarm is updated in place and keeps its position.
        Assert.Equal({"Reader|Tamper|No", "Zone|Zone full|No"}, Rows(frm.lvAlarms, 1, 2, 3))
    End Sub

    <Fact>
    Public Sub TheMusterFollowsZoneChangesAndActivity()
        ' A zone of -1 puts Bob and Cy in no zone, so "All zones" counts only Ann.
        env.Sql("INSERT INTO users (first_name, last_name, current_zone_id) VALUES ('Ann', 'Adams', 1), ('Bob', 'Brown', -1), ('Cy', 'Clark', -1)")
        Dim frm = CType(Open(GUARD_PAGES.MUSTER), frmMuster)
        Assert.Equal({"All zones|1", "Lobby|1", "Yard|0"}, Rows(frm.lvZones))

        env.Sql("UPDATE users SET current_zone_id = 2 WHERE id = 2")
        ' Ann's exit, recorded on her by the service.
        env.Sql("INSERT INTO activity (timestamp, user_id, zone_id) VALUES ('2024-05-01 10:00:00', 1, 0)")
        Poll()
        Assert.Equal({"All zones|1", "Lobby|0", "Yard|1"}, Rows(frm.lvZones))
        Assert.Equal({"Brown, Bob|Yard"}, Rows(frm.lvMuster, 0, 1))

        ' The handler is called directly, without a poll. Cy's entry goes to the top of the muster
        ' list.
        frm.HandleServerActivity(New List(Of ActivityData) From {New ActivityData With {.user_id = 3, .zone_id = 2, .timestamp = Date.UtcNow}})
        Assert.Equal({"Clark, Cy|Yard", "Brown, Bob|Yard"}, Rows(frm.lvMuster, 0, 1))
        ' Row 1 is Lobby, since "All zones" is row 0. Selecting it limits the muster list to
        ' Lobby, which is now empty.
        frm.lvZones.Items(1).Selected = True
        Assert.Empty(Rows(frm.lvMuster))
    End Sub

    <Fact>
    Public Sub OccupancyFollowsZoneChangesAndChangedRowsAndItsReportArrivesAsAPdf()
        env.Sql("INSERT INTO users (first_name, last_name, current_zone_id, current_zone_timestamp, last_seen_timestamp) VALUES ('Ann', 'Adams', 1, '2024-05-01 08:00:00', '2024-05-01 08:00:00'), ('Bob', 'Brown', 2, '2024-05-01 09:00:00', '2024-05-01 10:30:00')")
        Dim frm = CType(Open(GUARD_PAGES.OCCUPANCY), frmOccupancy)
        env.Sql("UPDATE users SET current_zone_id = 1, current_zone_timestamp = '2024-05-01 10:00:00' WHERE id = 2")
        Poll()
        ' Bob's newer zone timestamp puts him above Ann, which matches the order checked in
        ' OccupantsSortNewestFirstThenByLastAndFirstName.
        Assert.Equal({"Brown, Bob|Lobby", "Adams, Ann|Lobby"}, Rows(frm.lvOccupants, 0, 1))

        frm.DataObjectsDeletedHandler(New List(Of BaseData) From {New UserData With {.id = 1}})
        frm.DataObjectsChangedHandler(New List(Of BaseData) From {New ZoneData With {.id = 1, .name = "Hall"}})
        ' Both handlers are called directly. Deleting user 1 drops Ann's row, and renaming zone 1
        ' relabels Bob's zone cell.
        Assert.Equal({"Brown, Bob|Hall"}, Rows(frm.lvOccupants, 0, 1))

        Dim sReport As String = ""
        ' Captures the report text the page passes to GenerateLocalReport.
        AddHandler frm.GenerateLocalReport, Sub(s) sReport = s
        Dim sDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Only PDFs written after this moment, less one second, count as this test's report.
        Dim dStart = Date.Now.AddSeconds(-1)
        frm.btnReport.PerformClick()
        Assert.Contains("All zones: 1 occupant(s)", sReport)
        Assert.Contains("Brown, Bob", sReport)
        ' The error panel must stay hidden; its message text becomes the failure message if it is
        ' shown.
        Assert.False(g_frmMDIHost.pnlError.Visible, g_frmMDIHost.rtbErrorMessage.Text)
        Dim sText = ""
        ' Tries up to 100 times, 200 ms apart, for a PDF whose extracted text contains the report
        ' title. Passing "-" to pdftotext sends the text to standard output.
        For i = 1 To 100
            Dim sPdf = If(Directory.Exists(sDir), Directory.GetFiles(sDir, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= dStart), Nothing)
            If sPdf IsNot Nothing Then
                Using p = Process.Start(New ProcessStartInfo("pdftotext", """" & sPdf & """ -") With {.RedirectStandardOutput = True, .UseShellExecute = False})
                    sText = p.StandardOutput.ReadToEnd()
                End Using
            End If
            If sText.Contains("Occupancy Report") Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' The last column, Last Seen, is whole on the page.
        Assert.Contains(frm.lvOccupants.Items(0).SubItems(3).Text, sText)
    End Sub

    <Fact>
    Public Sub ReaderStatusFollowsDoorStreamStatusAndLocationChanges()
        env.Sql("INSERT INTO doors (name, status) VALUES ('Front', 'Locked'), ('Dock', 'Open')")
        env.Sql("INSERT INTO readers (name, reader_type, connected, door_id, status, location) VALUES ('HH1', 'handheld', 1, 1, 'OK', 'Lobby')")
        Dim frm = CType(Open(GUARD_PAGES.READER_STATUS), frmReaderStatus)
        Assert.Equal({"HH1|handheld|Connected|Front|OK|Lobby"}, Rows(frm.lvReaders))
        ' The doors are listed by name, so Dock comes before Front.
        Assert.Equal({"Dock|Open", "Front|Locked"}, Rows(frm.lvDoors))

        ' One change a poll, so each reaches the page through its own event.
        For Each sChange In {"door_id = 2", "connected = 0", "status = 'Low battery'", "location = 'Gate 3'"}
            env.Sql("UPDATE readers SET " & sChange & " WHERE name = 'HH1'")
            Poll()
        Next
        ' HH2 is inserted with no connection, door, status or location. It is expected to show as
        ' "Disconnected" with empty cells.
        env.Sql("INSERT INTO readers (name, reader_type) VALUES ('HH2', 'handheld')")
        Poll()
        ' The door's new status is applied through DoorChanged directly.
        frm.DoorChanged(New DoorData With {.id = 2, .name = "Dock", .status = "Closed"})
        Assert.Equal({"HH1|handheld|Disconnected|Dock|Low battery|Gate 3", "HH2|handheld|Disconnected|||"}, Rows(frm.lvReaders))
        Assert.Equal({"Dock|Closed", "Front|Locked"}, Rows(frm.lvDoors))
    End Sub

    <Fact>
    Public Sub TheAlarmPopupCountsNewAlarmsBySource()
        ' n builds a notification that carries only a source type.
        Dim n = Function(t As Integer) New AlarmNotificationData With {.alarm_source_type = t}
        ' Types 1 and 4 appear as Door and System, with two Door alarms counted together. An empty
        ' list still gives the header line, while Nothing gives an empty string.
        Assert.EndsWith("New Alarm Count: " & vbCrLf & "Door (2)" & vbCrLf & "System (1)", GetAlarmPopupMessage(New List(Of AlarmNotificationData) From {n(1), n(4), n(1)}))
        Assert.EndsWith("New Alarm Count: ", GetAlarmPopupMessage(New List(Of AlarmNotificationData)))
        Assert.Equal("", GetAlarmPopupMessage(Nothing))
    End Sub

    <Fact>
    Public Sub OccupantsSortNewestFirstThenByLastAndFirstName()
        ' Each item's Tag carries the timestamps the comparer reads: zone times at 10:mm and
        ' last-seen times at 11:mm.
        Dim at = Function(sLast As String, sFirst As String, iZoneMin As Integer, iSeenMin As Integer) New ListViewItem(sLast & ", " & sFirst) With {
            .Tag = New UserData With {.last_name = sLast, .first_name = sFirst, .current_zone_timestamp = New Date(2024, 5, 1, 10, iZoneMin, 0),
                                      .last_seen_timestamp = New Date(2024, 5, 1, 11, iSeenMin, 0)}}
        Dim items = {at("Adams", "Zoe", 0, 9), at("Smith", "Al", 5, 0), at("Brown", "Al", 0, 0), at("Adams", "Ann", 0, 1)}
        Dim order = Function(bLastSeen As Boolean)
                        ' Sorts a copy, so both orders start from the same unsorted array.
                        Dim arr = items.ToArray()
                        Array.Sort(arr, New OccupancyListViewItemComparer(GetType(UserData), bLastSeen))
                        Return arr.Select(Function(i) i.Text).ToArray()
                    End Function
        ' By zone time, Smith (10:05) comes first. The three people tied at 10:00 follow by last
        ' name, then first name: Adams Ann, Adams Zoe, Brown.
        Assert.Equal({"Smith, Al", "Adams, Ann", "Adams, Zoe", "Brown, Al"}, order(False))
        ' By last seen, Zoe (11:09) comes before Ann (11:01). Brown and Smith are tied at 11:00
        ' and fall back to last-name order.
        Assert.Equal({"Adams, Zoe", "Adams, Ann", "Brown, Al", "Smith, Al"}, order(True))
    End Sub

    <Fact>
    Public Sub TheAlarmsPageShowsOnlyUnacknowledgedAlarmsUnlessToldOtherwise()
        env.Sql("INSERT INTO alarms (alarm_source_type, description, acknowledged) VALUES (1, 'Old', 1), (1, 'Open', 0)")
        Dim frm = CType(Open(GUARD_PAGES.ALARMS), frmAlarms)
        Assert.Equal({"Open|No"}, Rows(frm.lvAlarms, 2, 3))
        frm.SetUnacknowledgedOnly(False, True)
        ' After this call the acknowledged "Old" alarm is listed too.
        Assert.Equal({"Open|No", "Old|Yes"}, Rows(frm.lvAlarms, 2, 3))
        env.Sql("UPDATE alarms SET acknowledged = 1 WHERE id = 2")
        Poll()
        ' While acknowledged alarms are shown, the alarm acknowledged in the database stays in the
        ' list and now reads "Yes".
        Assert.Equal({"Open|Yes", "Old|Yes"}, Rows(frm.lvAlarms, 2, 3))
        ' Showing the page again sets the filter back.
        ShowForm(GUARD_PAGES.ALARMS)
        env.Sql("UPDATE alarms SET description = 'Closed' WHERE id = 2")
        Poll()
        ' With the filter back on, the next poll removes the alarm that was acknowledged.
        Assert.Equal({"Old|Yes"}, Rows(frm.lvAlarms, 2, 3))
    End Sub
End Class
