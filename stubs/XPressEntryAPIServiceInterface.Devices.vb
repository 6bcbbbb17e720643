' Stand-in for the central service (continued): alarms, users' zones and readers, polled from the
' database, and the reader and alarm lists the pages load.
Imports Ralvaria.Models

Namespace XPressEntryAPIServiceInterface

    Partial Public Class cXPressEntryAPIServiceInterface

        ''' <summary>Per polled query, each row's values (by id) as the last poll saw them.</summary>
        Private ReadOnly m_Snapshots As New Dictionary(Of String, Dictionary(Of Long, Object()))

        ''' <summary>
        ''' The rows of sSql (id first) that are new or changed since the last poll, each with its
        ''' values at that poll (Nothing for a new row). The first poll only takes the baseline.
        ''' </summary>
        Private Function ChangedRows(sSql As String) As List(Of KeyValuePair(Of DataRow, Object()))
            Dim lst As New List(Of KeyValuePair(Of DataRow, Object()))
            Dim old As Dictionary(Of Long, Object()) = Nothing
            Dim bBaseline = Not m_Snapshots.TryGetValue(sSql, old)
            Dim snap As New Dictionary(Of Long, Object())
            For Each r As DataRow In XPEDatabase.Query(sSql).Rows
                Dim v = r.ItemArray, o As Object() = Nothing
                snap(CLng(v(0))) = v
                If Not bBaseline AndAlso Not (old.TryGetValue(CLng(v(0)), o) AndAlso v.SequenceEqual(o)) Then lst.Add(New KeyValuePair(Of DataRow, Object())(r, o))
            Next
            m_Snapshots(sSql) = snap
            Return lst
        End Function

        Private Shared Function ObjectsOf(Of T)(rows As IEnumerable(Of DataRow)) As List(Of T)
            Dim dt = rows.First().Table.Clone()
            For Each r In rows
                dt.ImportRow(r)
            Next
            Return XPEDatabase.ToObjects(GetType(T), dt).Cast(Of T).ToList()
        End Function

        Private Sub PollDevices()
            PollAlarms()
            PollUserZones()
            PollReaders()
        End Sub

        Private Sub PollAlarms()
            Dim changes = ChangedRows("SELECT * FROM alarms")
            Dim added = changes.Where(Function(c) c.Value Is Nothing).Select(Function(c) c.Key).ToList()
            Dim updated = changes.Where(Function(c) c.Value IsNot Nothing).Select(Function(c) c.Key).ToList()
            If added.Count > 0 Then
                Dim lst = ObjectsOf(Of AlarmActivityData)(added)
                Dim iQueue = CInt(XPEDatabase.Query("SELECT COUNT(*) FROM alarms WHERE acknowledged = 0 AND deleted_at IS NULL").Rows(0)(0))
                RaiseEvent OnAlarmEvents(lst, iQueue)
                RaiseEvent OnShowAlarmPopupNotification(lst.Select(Function(a) New AlarmNotificationData With {.id = a.id, .alarm_source_type = a.alarm_source_type}).ToList())
            End If
            If updated.Count > 0 Then RaiseEvent AlarmUpdated(ObjectsOf(Of AlarmActivityData)(updated))
        End Sub

        ''' <summary>
        ''' Users whose zone or zone entry time changed, new users in a zone and deleted users (zone -1)
        ''' raise OnUserZoneChanged, then OnZoneOccupanciesChanged.
        ''' </summary>
        Private Sub PollUserZones()
            Dim lst = ChangedRows("SELECT id, current_zone_id, current_zone_timestamp, deleted_at FROM users").
                Where(Function(c) c.Value IsNot Nothing OrElse CInt(c.Key(1)) > 0).
                Select(Function(c) New UserLastZoneData With {.user_id = CInt(c.Key(0)), .zone_id = If(IsDBNull(c.Key(3)), CInt(c.Key(1)), -1),
                                                              .timestamp = If(IsDBNull(c.Key(2)), CType(Nothing, Date?), CDate(c.Key(2)))}).ToList()
            If lst.Count = 0 Then Return
            RaiseEvent OnUserZoneChanged(lst)
            RaiseEvent OnZoneOccupanciesChanged()
        End Sub

        ''' <summary>
        ''' A changed reader raises the events of its changed stream, status and location; a new
        ''' reader, or one whose door or other columns changed, comes whole as OnReaderDoorChanged.
        ''' </summary>
        Private Sub PollReaders()
            For Each c In ChangedRows("SELECT * FROM readers WHERE deleted_at IS NULL")
                Dim r = ObjectsOf(Of ReaderData)({c.Key})(0)
                Dim bChanged = Function(sCol As String) c.Value IsNot Nothing AndAlso Not Equals(c.Value(c.Key.Table.Columns(sCol).Ordinal), c.Key(sCol))
                Dim bRaised = False
                If bChanged("connected") Then
                    If r.connected Then RaiseEvent OnReaderStreamConnected(r) Else RaiseEvent OnReaderStreamDisconnected(r)
                    bRaised = True
                End If
                If bChanged("status") Then
                    RaiseEvent OnReaderStatusChanged(New List(Of ReaderStatusData) From {New ReaderStatusData With {.reader_id = r.id, .status = r.status}})
                    bRaised = True
                End If
                If bChanged("location") Then
                    RaiseEvent ReaderLocationUpdated(New ReaderLocationData With {.reader_id = r.id, .location = r.location})
                    bRaised = True
                End If
                If Not bRaised OrElse bChanged("door_id") Then RaiseEvent OnReaderDoorChanged(r)
            Next
        End Sub

        ''' <summary>The alarms, oldest first; with bUnacknowledgedOnly only those not acknowledged.</summary>
        Public Function GetAlarms(bUnacknowledgedOnly As Boolean, ByRef sErr As String) As List(Of AlarmActivityData)
            Return RowsOf(Of AlarmActivityData)("deleted_at IS NULL" & If(bUnacknowledgedOnly, " AND acknowledged = 0", "") & " ORDER BY timestamp, id", sErr)
        End Function

    End Class

End Namespace
