Imports XPressEntryClient

Namespace Global.XPressEntryForms

    ''' <summary>What the pages share: their UI thread, rows and times; cOccupants below serves muster and occupancy.</summary>
    Friend Module modPages

        ''' <summary>
        ''' Runs a on frm's UI thread, queued there when called from the poll's thread; not at all
        ''' while frm has no window yet, as a page reads its data when it is first shown.
        ''' </summary>
        Public Sub OnUIThread(frm As Control, a As Action)
            If frm.InvokeRequired Then
                frm.BeginInvoke(a)
            ElseIf frm.IsHandleCreated Then
                a()
            End If
        End Sub

        ''' <summary>Puts item in place of lv's row named sName, else adds it (first with bTop); Nothing removes that row.</summary>
        Public Sub SetRow(lv As ListView, sName As String, item As ListViewItem, Optional bTop As Boolean = False)
            Dim old = lv.Items(sName)
            If item Is Nothing Then
                If old IsNot Nothing Then old.Remove()
                Return
            End If
            item.Name = sName
            If old IsNot Nothing Then
                lv.Items(old.Index) = item
            ElseIf bTop Then
                lv.Items.Insert(0, item)
            Else
                lv.Items.Add(item)
            End If
        End Sub

        ''' <summary>A stored (UTC) time in local time; "" for none.</summary>
        Public Function TimeText(d As Date?) As String
            Return If(d.HasValue, d.Value.ToLocalTime().ToString("g"), "")
        End Function
    End Module

    ''' <summary>
    ''' The users in zones as the muster and occupancy lists show them: read from the service, then
    ''' kept up to date from activity, zone changes and changed or deleted rows.
    ''' </summary>
    Friend Class cOccupants
        Public ReadOnly Users As New Dictionary(Of Integer, UserData)
        Public ReadOnly Zones As New Dictionary(Of Integer, String)
        Private ReadOnly m_api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface)
            m_api = api
        End Sub

        ''' <summary>Reads the zones and the users in them again; an error shows in the main window.</summary>
        Public Sub Reload()
            Dim sErr As String = ""
            Dim zs = m_api.FindDataObjects(ApplicationDataTypes.SUBSET_READER_AND_DOOR, "deleted_at IS NULL", -1, 0, "name", sErr)
            Dim us = m_api.FindDataObjects(ApplicationDataTypes.USER, "current_zone_id > 0 AND deleted_at IS NULL", -1, 0, "", sErr)
            If zs Is Nothing OrElse us Is Nothing Then
                DisplayError("Could not read the occupants: " & sErr)
                Return
            End If
            Zones.Clear()
            Users.Clear()
            ApplyData(zs.Concat(us).ToList(), False)
        End Sub

        ''' <summary>Puts the user in zone iZoneID (out of every zone when below 1) as of dTime.</summary>
        Private Sub MoveUser(iUserID As Integer, iZoneID As Integer, dTime As Date?)
            Dim u As UserData = Nothing
            If Not Users.TryGetValue(iUserID, u) Then
                If iZoneID < 1 Then Return
                u = TryCast(m_api.GetDataObject(ApplicationDataTypes.USER, iUserID, ""), UserData)
                If u Is Nothing Then Return
            End If
            u.current_zone_id = iZoneID
            u.current_zone_timestamp = dTime
            ApplyData(New List(Of BaseData) From {u}, False)
        End Sub

        ''' <summary>An activity with a zone moves its user there; any activity of an occupant is its last sighting.</summary>
        Public Sub ApplyActivity(lst As List(Of ActivityData))
            For Each a In lst
                If a.zone_id >= 0 Then MoveUser(a.user_id, a.zone_id, a.timestamp)
                If Users.ContainsKey(a.user_id) Then Users(a.user_id).last_seen_timestamp = a.timestamp
            Next
        End Sub

        Public Sub ApplyZoneChanges(lst As List(Of UserLastZoneData))
            For Each z In lst
                MoveUser(z.user_id, z.zone_id, z.timestamp)
            Next
        End Sub

        ''' <summary>Takes changed zones and users in; deleted ones (or all, with bDeleted) and users out of every zone leave.</summary>
        Public Sub ApplyData(lst As List(Of BaseData), bDeleted As Boolean)
            For Each b In lst
                Dim bGone = bDeleted OrElse b.deleted_at.HasValue
                If TypeOf b Is ZoneData Then
                    If bGone Then Zones.Remove(b.id) Else Zones(b.id) = CType(b, ZoneData).name
                ElseIf TypeOf b Is UserData Then
                    If bGone OrElse CType(b, UserData).current_zone_id < 1 Then Users.Remove(b.id) Else Users(b.id) = CType(b, UserData)
                End If
            Next
        End Sub

        ''' <summary>The number of users in zone iZoneID, or in all zones when it is below 1.</summary>
        Public Function Count(iZoneID As Integer) As Integer
            Return Users.Values.Where(Function(u) iZoneID < 1 OrElse u.current_zone_id = iZoneID).Count()
        End Function

        ''' <summary>
        ''' Lists the users of zone iZoneID (all when below 1) in lv, newest first by their last
        ''' sighting (bLastSeen) or zone entry; those not seen for 1, 4 or 12 hours are marked.
        ''' </summary>
        Public Sub Fill(lv As ListView, iZoneID As Integer, bLastSeen As Boolean)
            lv.BeginUpdate()
            lv.Items.Clear()
            For Each u In Users.Values.Where(Function(x) iZoneID < 1 OrElse x.current_zone_id = iZoneID)
                Dim sZone As String = Nothing
                If Not Zones.TryGetValue(u.current_zone_id, sZone) Then sZone = "#" & u.current_zone_id
                Dim dSeen = If(u.last_seen_timestamp, u.current_zone_timestamp)
                Dim dHours = If(dSeen.HasValue, (Date.UtcNow - dSeen.Value).TotalHours, 0)
                lv.Items.Add(New ListViewItem({u.last_name & ", " & u.first_name, sZone, TimeText(u.current_zone_timestamp), TimeText(u.last_seen_timestamp)}) With {
                    .Tag = u, .BackColor = If(dHours >= 12, Color.FromArgb(OCCUPANT_HIGHLIGHT_3), If(dHours >= 4, Color.FromArgb(OCCUPANT_HIGHLIGHT_2),
                                                     If(dHours >= 1, Color.FromArgb(OCCUPANT_HIGHLIGHT_1), lv.BackColor)))})
            Next
            lv.ListViewItemSorter = New OccupancyListViewItemComparer(GetType(UserData), bLastSeen)
            lv.Sort()
            lv.EndUpdate()
        End Sub
    End Class

End Namespace
