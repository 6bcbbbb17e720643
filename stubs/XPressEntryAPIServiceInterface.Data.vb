' Stand-in for the central service (continued): the poll of its data. What changed in the database
' since the last poll is raised as the service's events, so that rows another program writes (sqlite3,
' a second client) reach the open pages.
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Ralvaria.Models

Namespace XPressEntryAPIServiceInterface

    Partial Public Class cXPressEntryAPIServiceInterface

        ''' <summary>
        ''' The tables the poll follows, by the type of their rows: new activity by id (the first entry),
        ''' the others by comparing each row with its values at the last poll.
        ''' </summary>
        Private Shared ReadOnly m_Tables As New Dictionary(Of Type, String) From {
            {GetType(ActivityData), "activity"}, {GetType(SettingsData), "settings"}, {GetType(UDFData), "udfs"}, {GetType(EventData), "events"},
            {GetType(UserData), "users"}, {GetType(UsersUDFsData), "users_udfs"}, {GetType(BadgeData), "badges"}, {GetType(CompanyData), "companies"},
            {GetType(UserProfileData), "user_profiles"}, {GetType(ZoneData), "zones"}, {GetType(ReaderData), "readers"}, {GetType(DoorData), "doors"},
            {GetType(QuestionnaireAnswerData), "questionnaire_answers"}}

        ''' <summary>Each row as JSON at the last poll, by table and id; Nothing until the first poll takes them.</summary>
        Private m_Rows As Dictionary(Of String, String)
        Private m_iLastActivityID As Integer

        ''' <summary>
        ''' The database is lost when its file is missing (or a query fails); the connection is closed so
        ''' that the file is opened afresh once it is back. The first poll only takes the rows as they
        ''' are; later ones raise the settings, UDFs, events, rows and activity that are new or changed.
        ''' </summary>
        Private Sub PollData()
            If Not File.Exists(XPEDatabase.DatabasePath()) Then
                XPEDatabase.Close()
                Throw New FileNotFoundException("The service's database is missing: " & XPEDatabase.DatabasePath())
            End If
            Dim bFirst = m_Rows Is Nothing
            If bFirst Then m_Rows = New Dictionary(Of String, String)
            Dim iLast = m_iLastActivityID
            m_iLastActivityID = CInt(XPEDatabase.Query("SELECT IFNULL(MAX(id), 0) FROM activity").Rows(0)(0))
            Dim lChanged As New List(Of BaseData), lDeleted As New List(Of BaseData)
            For Each kv In m_Tables.Skip(1)
                Dim dt = XPEDatabase.Query("SELECT * FROM " & kv.Value), dtNew = dt.Clone(), j = JArray.FromObject(dt)
                ' For the settings (one row) sRow and sOld end as its values now and at the last poll.
                Dim sRow As String = Nothing, sOld As String = Nothing
                For i = 0 To dt.Rows.Count - 1
                    Dim sKey = kv.Value & ":" & dt.Rows(i)("id").ToString()
                    sRow = j(i).ToString(Formatting.None)
                    If m_Rows.TryGetValue(sKey, sOld) AndAlso sOld = sRow Then Continue For
                    m_Rows(sKey) = sRow
                    dtNew.ImportRow(dt.Rows(i))
                Next
                If bFirst OrElse dtNew.Rows.Count = 0 Then Continue For
                If kv.Key Is GetType(SettingsData) Then
                    RaiseEvent OnSettingsSaved(New cSettingsVariables With {.SerializedHash = sRow, .PreviousHash = sOld})
                    Continue For
                End If
                Dim lst = XPEDatabase.ToObjects(kv.Key, dtNew).Cast(Of BaseData).ToList()
                If kv.Key Is GetType(UDFData) Then
                    RaiseEvent OnUDFsUpdated(Rows(GetType(UDFData), "deleted_at IS NULL ORDER BY display_index").Cast(Of UDFData).ToList())
                ElseIf kv.Key Is GetType(EventData) Then
                    For Each e In lst : RaiseEvent OnEventModified(e.id) : Next
                Else
                    lChanged.AddRange(lst.Where(Function(b) b.deleted_at Is Nothing))
                    lDeleted.AddRange(lst.Where(Function(b) b.deleted_at IsNot Nothing))
                End If
            Next
            If lChanged.Count > 0 Then RaiseEvent DataObjectsChanged(lChanged)
            If lDeleted.Count > 0 Then RaiseEvent DataObjectsDeleted(lDeleted)
            If bFirst OrElse m_iLastActivityID <= iLast Then Return
            Dim lActivity = GetRows(Of ActivityData)("x.id > @p0 AND x.id <= @p1", iLast, m_iLastActivityID)
            If lActivity.Count > 0 Then RaiseEvent ActivityCreated(lActivity)
        End Sub

        ''' <summary>
        ''' The rows of type T (activity, events, answers) that are not deleted and match sWhere, where the
        ''' table is x, oldest first; activity and answers come with their user's "last, first".
        ''' </summary>
        Public Function GetRows(Of T)(sWhere As String, ParamArray args As Object()) As List(Of T)
            CheckConnection()
            Dim sUser = If(GetType(T).GetField("user_name") Is Nothing, "", ", (SELECT u.last_name || ', ' || u.first_name FROM users u WHERE u.id = x.user_id) AS user_name")
            Dim sSql = "SELECT x.*" & sUser & " FROM " & m_Tables(GetType(T)) & " x WHERE x.deleted_at IS NULL AND " & sWhere & " ORDER BY x.timestamp, x.id"
            Return XPEDatabase.ToObjects(GetType(T), XPEDatabase.Query(sSql, args)).Cast(Of T).ToList()
        End Function
    End Class

End Namespace
