' Stand-in for the central service and its client library (XPressEntryAPIServiceInterface): the
' calls run in process against a SQLite database made from schema.sql on first use.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Ralvaria.Models
Imports Ralvaria.Authentication
Imports XPressEntry

Namespace XPressEntryAPIServiceInterface

    ''' <summary>The service's database: XPE_DB names the file, else xpressentry.db in the data folder.</summary>
    Public Module XPEDatabase
        Private ReadOnly m_Lock As New Object
        Private m_Conn As SqliteConnection
        Private m_sPath As String
        Private ReadOnly m_Columns As New Dictionary(Of String, List(Of String))

        Friend ReadOnly Tables As New Dictionary(Of Type, String) From {
            {GetType(UserData), "users"}, {GetType(UserProfileData), "user_profiles"}, {GetType(CompanyData), "companies"},
            {GetType(BadgeTypeData), "badge_types"}, {GetType(GroupData), "access_groups"}, {GetType(ZoneData), "zones"},
            {GetType(BadgeData), "badges"}, {GetType(ComplexBadgeData), "complex_badges"}, {GetType(PictureData), "pictures"},
            {GetType(UDFData), "udfs"}, {GetType(UsersUDFsData), "users_udfs"}, {GetType(LoginData), "logins"},
            {GetType(GroupUserData), "group_users"}, {GetType(UserZoneData), "user_zones"}, {GetType(SettingsData), "settings"},
            {GetType(ReaderData), "readers"}, {GetType(DoorData), "doors"}, {GetType(ActivityData), "activity"},
            {GetType(AlarmActivityData), "alarms"}}

        Public Function DatabasePath() As String
            Dim s = Environment.GetEnvironmentVariable("XPE_DB")
            If String.IsNullOrEmpty(s) Then s = Ralvaria.Utilities.GetAndCreateAppDataPath(True) & "xpressentry.db"
            Return s
        End Function

        Public Function IsThisMachine(sMachineName As String) As Boolean
            Dim s = If(sMachineName, "").Trim().ToLowerInvariant()
            Return s = "localhost" OrElse s = "127.0.0.1" OrElse s = "::1" OrElse s = Dns.GetHostName().ToLowerInvariant() OrElse s = Environment.MachineName.ToLowerInvariant()
        End Function

        Private Function Connection() As SqliteConnection
            If m_Conn IsNot Nothing AndAlso m_sPath = DatabasePath() Then Return m_Conn
            If m_Conn IsNot Nothing Then m_Conn.Dispose()
            m_sPath = DatabasePath()
            m_Columns.Clear()
            Dim bNew = Not File.Exists(m_sPath)
            m_Conn = New SqliteConnection("Data Source=" & m_sPath & ";DateTimeKind=Utc")
            m_Conn.Open()
            If bNew Then
                Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(XPEDatabase).Assembly.Location), "schema.sql")), m_Conn)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return m_Conn
        End Function

        Private Function Command(sSql As String, args As Object()) As SqliteCommand
            Dim cmd As New SqliteCommand(sSql, Connection())
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function Query(sSql As String, ParamArray args As Object()) As DataTable
            SyncLock m_Lock
                Using cmd = Command(sSql, args), rdr = cmd.ExecuteReader()
                    Dim dt As New DataTable
                    dt.Load(rdr)
                    Return dt
                End Using
            End SyncLock
        End Function

        Public Function Exec(sSql As String, ParamArray args As Object()) As Long
            SyncLock m_Lock
                Using cmd = Command(sSql, args)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "SELECT last_insert_rowid()"
                    Return CLng(cmd.ExecuteScalar())
                End Using
            End SyncLock
        End Function

        Public Sub Close()
            SyncLock m_Lock
                If m_Conn IsNot Nothing Then m_Conn.Dispose()
                m_Conn = Nothing
            End SyncLock
        End Sub

        Friend Function Columns(sTable As String) As List(Of String)
            SyncLock m_Lock
                If Not m_Columns.ContainsKey(sTable) Then
                    m_Columns(sTable) = Query("PRAGMA table_info(" & sTable & ")").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name"))).ToList()
                End If
                Return m_Columns(sTable)
            End SyncLock
        End Function

        Private Function FieldOf(t As Type, sName As String) As FieldInfo
            Return t.GetField(sName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        ''' <summary>One object of type t a row, each field set from its column.</summary>
        Friend Function ToObjects(t As Type, dt As DataTable) As List(Of Object)
            Dim lst As New List(Of Object)
            For Each r As DataRow In dt.Rows
                Dim o = Activator.CreateInstance(t)
                For Each c As DataColumn In dt.Columns
                    Dim f = FieldOf(t, c.ColumnName)
                    If f Is Nothing OrElse IsDBNull(r(c)) Then Continue For
                    Dim v = r(c), ft = If(Nullable.GetUnderlyingType(f.FieldType), f.FieldType)
                    If ft.IsEnum Then
                        v = [Enum].ToObject(ft, CInt(v))
                    ElseIf ft Is GetType(Date) Then
                        v = If(TypeOf v Is Date, v, Date.Parse(CStr(v)))
                    ElseIf ft IsNot GetType(Byte()) Then
                        v = Convert.ChangeType(v, ft)
                    End If
                    f.SetValue(o, v)
                Next
                lst.Add(o)
            Next
            Return lst
        End Function

        ''' <summary>Inserts (id &lt; 1, then sets the new id) or updates the object's row.</summary>
        Friend Sub Save(o As Object)
            Dim sTable = Tables(o.GetType())
            Dim cols = Columns(sTable).Where(Function(c) c <> "id" AndAlso FieldOf(o.GetType(), c) IsNot Nothing).ToList()
            Dim vals = cols.Select(Function(c)
                                       Dim v = FieldOf(o.GetType(), c).GetValue(o)
                                       Return If(v IsNot Nothing AndAlso v.GetType().IsEnum, CInt(v), v)
                                   End Function).ToList()
            Dim idField = FieldOf(o.GetType(), "id")
            Dim id = CInt(idField.GetValue(o))
            If id < 1 Then
                idField.SetValue(o, CInt(Exec("INSERT INTO " & sTable & " (" & String.Join(", ", cols) & ") VALUES (" &
                                              String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")", vals.ToArray())))
            Else
                vals.Add(id)
                Exec("UPDATE " & sTable & " SET " & String.Join(", ", cols.Select(Function(c, i) c & " = @p" & i)) & " WHERE id = @p" & cols.Count, vals.ToArray())
            End If
        End Sub
    End Module

    Partial Public Class cXPressEntryAPIServiceInterface
        Implements IDisposable, IXPressEntryAPI

        Public Event OnDataUpdatedFromDataManagerOrImport(ht As Hashtable)
        Public Event OnZoneOccupanciesChanged()
        Public Event DataObjectsChanged(lst As List(Of BaseData))
        Public Event DataObjectsDeleted(lst As List(Of BaseData))
        Public Event ActivityCreated(lst As List(Of ActivityData))
        Public Event OnUserZoneChanged(lst As List(Of UserLastZoneData))
        Public Event OnAlarmEvents(lst As List(Of AlarmActivityData), iQueueCount As Integer)
        Public Event OnServiceStatusChanged(bConnected As Boolean, iConnectedStatus As modXPEDataTypes.CONNECTION_STATUS, sMsg As String)
        Public Event OnReaderStreamConnected(rData As ReaderData)
        Public Event OnReaderStreamDisconnected(rData As ReaderData)
        Public Event OnReaderDoorChanged(r As ReaderData)
        Public Event OnReaderStatusChanged(lst As List(Of ReaderStatusData))
        Public Event OnEventModified(iEventID As Integer)
        Public Event OnSettingsSaved(settings As cSettingsVariables)
        Public Event OnUDFsUpdated(lUDFs As List(Of UDFData))
        Public Event OnShowErrorMessage(smsg As String)
        Public Event AlarmUpdated(lst As List(Of AlarmActivityData))
        Public Event ReaderLocationUpdated(readerLocationdata As ReaderLocationData)
        Public Event OnShowAlarmPopupNotification(notifications As List(Of AlarmNotificationData))

        Private m_sMachineName As String
        Private m_sIdToken As String

        ''' <summary>With bUseTimer the database is polled this often for what changed since the last poll.</summary>
        Public Shared PollIntervalMs As Integer = 1000
        Private m_Timer As Threading.Timer
        Private ReadOnly m_PollLock As New Object
        Private m_bConnected As Boolean = True

        Public Sub New(sMachineName As String, res As LoginResult, sAppName As String, bValidateCert As Boolean, sCertID As String,
                       bUseTimer As Boolean, client As XPEApplicationServiceInterface.XPE_API_CLIENT)
            SetServiceConnectionDetails(sMachineName, res?.IdToken, bValidateCert, sCertID)
            ' The first poll, at once, takes the rows as they are, so what comes after reaches the pages.
            If bUseTimer Then Poll()
            If bUseTimer Then m_Timer = New Threading.Timer(AddressOf Poll, Nothing, PollIntervalMs, PollIntervalMs)
        End Sub

        ''' <summary>
        ''' One poll, on the timer's thread: raises the service's events for the rows changed since the
        ''' last poll, and OnServiceStatusChanged when the database is lost or found again.
        ''' </summary>
        Public Sub Poll(Optional state As Object = Nothing)
            If Not Threading.Monitor.TryEnter(m_PollLock) Then Return
            Try
                CheckConnection()
                PollData()
                PollDevices()
                If Not m_bConnected Then
                    m_bConnected = True
                    RaiseEvent OnServiceStatusChanged(True, modXPEDataTypes.CONNECTION_STATUS.CONNECTED, "")
                End If
            Catch ex As Exception
                If m_bConnected Then
                    m_bConnected = False
                    RaiseEvent OnServiceStatusChanged(False, modXPEDataTypes.CONNECTION_STATUS.DISCONNECTED, ex.Message)
                    RaiseEvent OnShowErrorMessage(ex.Message)
                End If
            Finally
                Threading.Monitor.Exit(m_PollLock)
            End Try
        End Sub

        ''' <summary>Activity, data changes, events, settings and UDFs.</summary>
        Partial Private Sub PollData()
        End Sub

        ''' <summary>Alarms, users' zones and readers.</summary>
        Partial Private Sub PollDevices()
        End Sub

        Public Sub SetServiceConnectionDetails(sMachineName As String, sIdToken As String, bValidateCert As Boolean, sCertID As String)
            m_sMachineName = sMachineName
            m_sIdToken = sIdToken
        End Sub

        Public Sub UpdateTokens(res As LoginResult)
            m_sIdToken = res?.IdToken
        End Sub

        ''' <summary>Every call goes through here: the machine name must be this machine.</summary>
        Private Sub CheckConnection()
            If Not XPEDatabase.IsThisMachine(m_sMachineName) Then Throw New WebException("Could not connect to the service at '" & m_sMachineName & "'")
        End Sub

        Public Sub CloseChannel()
            Dispose()
            XPEDatabase.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Timer IsNot Nothing Then m_Timer.Dispose()
            m_Timer = Nothing
            ' Waits for a poll under way to end.
            SyncLock m_PollLock
            End SyncLock
        End Sub

        Private Shared Function TableOf(adt As modXPEModelDataTypes.ApplicationDataTypes) As String
            Return XPEDatabase.Tables(BaseData.GetTypeFromApplicationDataType(adt))
        End Function

        Private Shared Function WhereClause(sWhere As String) As String
            sWhere = If(sWhere, "").Trim()
            If sWhere = "" OrElse sWhere.StartsWith("WHERE ", StringComparison.OrdinalIgnoreCase) Then Return " " & sWhere
            Return " WHERE " & sWhere
        End Function

        Public Function FindDataObjects(adt As modXPEModelDataTypes.ApplicationDataTypes, sWhere As String, iLimit As Integer, iOffset As Integer,
                                        sOrder As String, ByRef sErr As String, Optional s As String = "") As List(Of BaseData)
            Try
                CheckConnection()
                Dim sSql = "SELECT * FROM " & TableOf(adt) & WhereClause(sWhere)
                If Not String.IsNullOrWhiteSpace(sOrder) Then sSql &= " ORDER BY " & sOrder
                sSql &= " LIMIT " & iLimit & " OFFSET " & Math.Max(iOffset, 0)
                Return XPEDatabase.ToObjects(BaseData.GetTypeFromApplicationDataType(adt), XPEDatabase.Query(sSql)).Cast(Of BaseData).ToList()
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The objects of type t whose rows match sWhere, with values as @p0, @p1, ...</summary>
        Private Function Rows(t As Type, sWhere As String, ParamArray args As Object()) As List(Of BaseData)
            Return XPEDatabase.ToObjects(t, XPEDatabase.Query("SELECT * FROM " & XPEDatabase.Tables(t) & " WHERE " & sWhere, args)).Cast(Of BaseData).ToList()
        End Function

        Public Function GetDataObject(adt As modXPEModelDataTypes.ApplicationDataTypes, iID As Integer, ByRef sErr As String) As BaseData Implements IXPressEntryAPI.GetDataObject
            Try
                CheckConnection()
                Dim lst = Rows(BaseData.GetTypeFromApplicationDataType(adt), "id = @p0", iID)
                If lst.Count = 0 Then sErr = "No record with id " & iID
                Return lst.FirstOrDefault()
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>Reloads obj by its id; a user comes with its badges, UDF values and picture in lstDependencies.</summary>
        Public Function GetDataObjectAndDepedencies(adt As modXPEModelDataTypes.ApplicationDataTypes, bShowDeleted As Boolean, bArg3 As Boolean,
                                                    ByRef obj As BaseData, ByRef sErr As String) As Boolean
            Try
                CheckConnection()
                Dim lst = Rows(BaseData.GetTypeFromApplicationDataType(adt), "id = @p0" & If(bShowDeleted, "", " AND deleted_at IS NULL"), obj.id)
                If lst.Count = 0 Then
                    sErr = "No record with id " & obj.id
                    Return False
                End If
                obj = lst(0)
                Dim deps As New List(Of BaseData)
                Dim u = TryCast(obj, UserData)
                If u IsNot Nothing Then
                    deps.AddRange(Rows(GetType(BadgeData), "user_id = @p0 AND deleted_at IS NULL ORDER BY id", u.id))
                    deps.AddRange(Rows(GetType(UsersUDFsData), "user_id = @p0 AND deleted_at IS NULL ORDER BY id", u.id))
                    deps.AddRange(Rows(GetType(PictureData), "id = @p0 AND deleted_at IS NULL", u.picture_id))
                End If
                obj.lstDependencies = deps.Select(Function(d) New BaseDataDependency With {.data = d}).ToList()
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function

        Public Function UpdateOrCreateDataObject(obj As BaseData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.UpdateOrCreateDataObject
            Try
                CheckConnection()
                XPEDatabase.Save(obj)
                Dim login = TryCast(obj, LoginData)
                If login IsNot Nothing AndAlso login.update_password Then
                    XPEDatabase.Exec("UPDATE logins SET password_hash = @p0, must_change_password = 0 WHERE id = @p1", HashPassword(login.new_password), login.id)
                End If
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function

        Public Function CreateDataObject(adt As modXPEModelDataTypes.ApplicationDataTypes, obj As BaseData, ByRef sErr As String) As BaseData
            obj.id = -1
            Return If(UpdateOrCreateDataObject(obj, sErr), obj, Nothing)
        End Function

        Public Function DeleteDataObject(adt As modXPEModelDataTypes.ApplicationDataTypes, iID As Integer, ByRef sErr As String) As Boolean
            Try
                CheckConnection()
                XPEDatabase.Exec("UPDATE " & TableOf(adt) & " SET deleted_at = @p0 WHERE id = @p1", Date.UtcNow, iID)
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function

        Public Function GetSettingsData() As SettingsData Implements IXPressEntryAPI.GetSettingsData
            CheckConnection()
            Return XPEDatabase.ToObjects(GetType(SettingsData), XPEDatabase.Query("SELECT * FROM settings ORDER BY id LIMIT 1")).Cast(Of SettingsData).FirstOrDefault()
        End Function

        ''' <summary>The client reader of this device, created on first use; sReaderName gets its name.</summary>
        Public Function FindOrCreateClientReader(sComputerName As String, sDeviceId As String, ByRef sReaderName As String) As Integer
            CheckConnection()
            Dim dt = XPEDatabase.Query("SELECT id, name FROM readers WHERE device_id = @p0 AND deleted_at IS NULL", sDeviceId)
            If dt.Rows.Count = 0 Then
                sReaderName = sComputerName
                Return CInt(XPEDatabase.Exec("INSERT INTO readers (name, device_id, reader_type) VALUES (@p0, @p1, 'client')", sComputerName, sDeviceId))
            End If
            sReaderName = CStr(dt.Rows(0)("name"))
            Return CInt(dt.Rows(0)("id"))
        End Function

        Private Const USER_FROM As String = " FROM users u LEFT JOIN user_profiles up ON up.id = u.user_profile_id WHERE u.deleted_at IS NULL"
        Private Const USER_ORDER As String = " ORDER BY u.last_name, u.first_name, u.id"

        Private Shared Function UserFilter(sFilter As String) As String
            Return If(String.IsNullOrWhiteSpace(sFilter), "", " AND (" & sFilter & ")")
        End Function

        ''' <summary>A page of users, "last, first" order; iTotalRecords gets the count the filter leaves.</summary>
        Public Function GetUsers(iLimit As Integer, iOffset As Integer, iUserID As Integer, ByRef sErr As String, sFilter As String,
                                 ByRef iTotalRecords As Integer, bIncludeDependencies As Boolean) As List(Of UserData)
            Try
                CheckConnection()
                iTotalRecords = CInt(XPEDatabase.Query("SELECT COUNT(*)" & USER_FROM & UserFilter(sFilter)).Rows(0)(0))
                Dim dt = XPEDatabase.Query("SELECT u.*" & USER_FROM & UserFilter(sFilter) & USER_ORDER & " LIMIT " & iLimit & " OFFSET " & Math.Max(iOffset, 0))
                Return XPEDatabase.ToObjects(GetType(UserData), dt).Cast(Of UserData).ToList()
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        Private Function RowsOf(Of T)(sWhere As String, ByRef sErr As String) As List(Of T)
            Try
                CheckConnection()
                Return Rows(GetType(T), sWhere).Cast(Of T).ToList()
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function

        Public Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData)
            Return RowsOf(Of ReaderData)("reader_type = 'handheld' AND deleted_at IS NULL ORDER BY name", sErr)
        End Function

        Public Function GetAllDoors(ByRef sErr As String) As List(Of DoorData)
            Return RowsOf(Of DoorData)("deleted_at IS NULL ORDER BY name", sErr)
        End Function

        ''' <summary>Stores the control message for each reader named, for the handhelds to fetch.</summary>
        Public Function SendHandheldControlMessage(lstReaderIDs As List(Of Integer), iControlMessage As Integer, iUserID As Integer, sMsg As String) As Boolean
            CheckConnection()
            For Each iReaderID In lstReaderIDs
                XPEDatabase.Exec("INSERT INTO handheld_control_messages (reader_id, control_message, user_id, message, created_at) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                 iReaderID, iControlMessage, iUserID, sMsg, Date.UtcNow)
            Next
            Return True
        End Function
    End Class

End Namespace
