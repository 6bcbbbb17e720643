' Bridges the guard client to the XPressEntry service: it builds or refreshes one shared API
' service object and one reports object, and routes each service event to whichever guard forms
' are open. Events arrive through handlers wired once, when the service object is first created.
' Each handler looks up the relevant open forms through modGuard.GetExistingForm and forwards the
' data to them, so nothing happens for a view that is not open. The status, error and popup
' routines reach only the globally held login, setup and MDI host forms. A comparer at the end
' orders occupancy list items by newest timestamp, then by name.
Imports Newtonsoft.Json
Imports Ralvaria.Authentication
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntry
Imports XPressEntry.modXPEDataTypes
Imports XPressReports

Module modServiceInterface

    ''' <summary>
    ''' Shared API service connection. It is created on the first call to
    ''' CreateOrUpdateXPEAPIServiceObject and reused on later calls, so its event handlers are
    ''' attached exactly once.
    ''' </summary>
    Public g_cXPEAPIService As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface = Nothing
    ''' <summary>
    ''' Shared reports object. It is replaced with a new instance on every call to
    ''' CreateOrUpdateXPEAPIServiceObject.
    ''' </summary>
    Public g_xpr As IXPressReports
    ''' <summary>
    ''' Status and popup routines below reach these forms only while their variables are not
    ''' Nothing, and for status updates only while the forms are visible.
    ''' </summary>
    Public g_frmServiceSetup As frmServiceSetup = Nothing
    Public g_frmLogin As frmLogin = Nothing
    Public g_frmMDIHost As frmMDIHost = Nothing

    ''' <summary>
    ''' Call this after each login or connection change. The first call constructs the service and
    ''' attaches all handlers. Later calls only push new connection details and tokens into the
    ''' existing object, which avoids attaching the same handlers twice and doubling every event.
    ''' </summary>
    Public Sub CreateOrUpdateXPEAPIServiceObject(sMachineName As String, res As LoginResult, bValidateCert As Boolean, sCertID As String, Optional bUseTimer As Boolean = True)
        If g_cXPEAPIService Is Nothing Then
            g_cXPEAPIService = New XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface(sMachineName, res, "Guard Application",
                                                                     bValidateCert, sCertID, bUseTimer,
                                                                     XPEApplicationServiceInterface.XPE_API_CLIENT.GuardClient)
            AddHandler g_cXPEAPIService.OnDataUpdatedFromDataManagerOrImport, AddressOf DataUpdatedFromDataManagerOrImport
            AddHandler g_cXPEAPIService.OnZoneOccupanciesChanged, AddressOf ZoneOccupanciesChanged
            AddHandler g_cXPEAPIService.DataObjectsChanged, AddressOf DataObjectsChangedHandler
            AddHandler g_cXPEAPIService.DataObjectsDeleted, AddressOf DataObjectsDeletedHandler
            AddHandler g_cXPEAPIService.ActivityCreated, AddressOf ActivityCreatedHandler
            AddHandler g_cXPEAPIService.OnUserZoneChanged, AddressOf UserZoneChangedHandler
            AddHandler g_cXPEAPIService.OnAlarmEvents, AddressOf AlarmEventHandler
            AddHandler g_cXPEAPIService.OnServiceStatusChanged, AddressOf ServiceStatusChangedHandler
            AddHandler g_cXPEAPIService.OnReaderStreamConnected, AddressOf ReaderStreamConnected
            AddHandler g_cXPEAPIService.OnReaderStreamDisconnected, AddressOf ReaderStreamDisconnected
            AddHandler g_cXPEAPIService.OnReaderDoorChanged, AddressOf ReaderDoorChanged
            AddHandler g_cXPEAPIService.OnReaderStatusChanged, AddressOf ReaderStatusChanged
            AddHandler g_cXPEAPIService.OnEventModified, AddressOf EventModified
            AddHandler g_cXPEAPIService.OnSettingsSaved, AddressOf SettingsSaved
            AddHandler g_cXPEAPIService.OnUDFsUpdated, AddressOf UDFsUpdated
            AddHandler g_cXPEAPIService.OnShowErrorMessage, AddressOf ShowErrorMessage
            AddHandler g_cXPEAPIService.AlarmUpdated, AddressOf AlarmUpdatedHandler
            AddHandler g_cXPEAPIService.ReaderLocationUpdated, AddressOf ReaderLocationUpdatedHandler
            AddHandler g_cXPEAPIService.OnShowAlarmPopupNotification, AddressOf ShowAlarmPopupNotification
        Else
            ' The null-conditional passes Nothing as the token when res is Nothing, instead of
            ' throwing.
            g_cXPEAPIService.SetServiceConnectionDetails(sMachineName, res?.IdToken, bValidateCert, sCertID)
            g_cXPEAPIService.UpdateTokens(res)
        End If

        ' Any existing reports object is shut down and discarded so that it never keeps the old
        ' machine name or tokens.
        If g_xpr Is Nothing = False Then
            g_xpr.ShutdownXPressReports()
            g_xpr = Nothing
        End If
        ' After the block above, g_xpr is always Nothing here, so a new reports instance is built
        ' on every call with the current connection settings.
        If g_xpr Is Nothing Then
            g_xpr = New XPressReports.XPressReports(sMachineName, 29999, res, "XPressEntry Client",
                                                    bValidateCert, sCertID, Nothing, XPEApplicationServiceInterface.XPE_API_CLIENT.GuardClient)
        End If
    End Sub

    Public Sub HandleOnReportChanged(rep As XPressReports.ReportInformation)
    End Sub

    Private Sub ServiceStatusChangedHandler(bConnected As Boolean, iConnectedStatus As CONNECTION_STATUS, sMsg As String)
        UpdateServiceStatus(bConnected, iConnectedStatus, sMsg)
    End Sub

    ''' <summary>
    ''' Forwards the connection state only to the forms that exist and are visible. iConnectedStatus
    ''' is accepted but not passed on; each form receives only the flag and the message.
    ''' </summary>
    Public Sub UpdateServiceStatus(bConnected As Boolean, iConnectedStatus As CONNECTION_STATUS, sMsg As String)
        If g_frmLogin Is Nothing = False AndAlso g_frmLogin.Visible Then
            g_frmLogin.UpdateServiceStatus(bConnected, sMsg)
        End If
        If g_frmServiceSetup Is Nothing = False AndAlso g_frmServiceSetup.Visible Then
            g_frmServiceSetup.UpdateServiceStatus(bConnected, sMsg)
        End If
        If g_frmMDIHost Is Nothing = False AndAlso g_frmMDIHost.Visible Then
            g_frmMDIHost.UpdateServiceStatus(bConnected, sMsg)
        End If
    End Sub

    ''' <summary>
    ''' Each reader handler below follows the same pattern: it looks for an open reader status view,
    ''' casts it, and hands the data over. If the view is not open, the event is dropped.
    ''' </summary>
    Private Sub ReaderStreamConnected(rData As ReaderData)
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmReaderStatus).ReaderStreamConnected(rData)
        End If
    End Sub
    Private Sub ReaderStreamDisconnected(rData As ReaderData)
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmReaderStatus).ReaderStreamDisconnected(rData)
        End If
    End Sub
    Private Sub ReaderDoorChanged(r As ReaderData)
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmReaderStatus).ReaderChanged(r)
        End If
    End Sub

    ''' <summary>
    ''' Passes the whole status list through in one call rather than one reader at a time.
    ''' </summary>
    Private Sub ReaderStatusChanged(lst As List(Of ReaderStatusData))
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmReaderStatus).ReaderStatusChanged(lst)
        End If
    End Sub

    Public Sub ReaderLocationUpdatedHandler(readerLocationdata As ReaderLocationData)
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmReaderStatus).ReaderLocationUpdated(readerLocationdata)
        End If
    End Sub

    ''' <summary>
    ''' Only the events view reacts to this. The form receives just the event ID and must reload the
    ''' details itself.
    ''' </summary>
    Private Sub EventModified(iEventID As Integer)
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewEvents)
        If frm Is Nothing = False Then
            CType(frm, frmEvents).HandleEventModified(iEventID)
        End If
    End Sub

    Public Delegate Sub UserZoneChangedHandlerDelegate(lst As List(Of UserLastZoneData))
    ''' <summary>
    ''' Forwards only the alarm list to the open alarms view; iQueueCount is not passed on.
    ''' </summary>
    Public Sub AlarmEventHandler(lst As List(Of AlarmActivityData), iQueueCount As Integer)

        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewAlarms)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmAlarms).AlarmEventHandler(lst)
        End If
    End Sub
    Public Sub AlarmUpdatedHandler(lst As List(Of AlarmActivityData))
        Dim frm As Form
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewAlarms)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmAlarms).AlarmsUpdated(lst)
        End If
    End Sub
    ''' <summary>
    ''' Runs only when DeserializeHash succeeds. The UDFs are loaded and the global settings are
    ''' updated before any form is notified, so each form's HandleSettingsChanged already sees the
    ''' new values.
    ''' </summary>
    Private Sub SettingsSaved(settings As cSettingsVariables)
        Dim sHash As String
        Dim frm As Form

        sHash = ""
        If settings.DeserializeHash(sHash) Then
            settings.LoadUDFs()

            UpdateSettingsFromEvent(settings)
            ' The activity view is looked up here but notified only after the image-list work
            ' below.
            frm = modGuard.GetExistingForm(GUARD_PAGES.ViewActivity)
            Try
                ' A change to TileImageSize rebuilds the shared tile image list. The muster and
                ' occupancy views unbind it first so that neither is left bound to the list that
                ' is about to be disposed. The null-conditional calls skip views that are not
                ' open.
                If settings.GetChangedSettings.ContainsKey("TileImageSize") Then
                    CType(modGuard.GetExistingForm(GUARD_PAGES.ViewMuster), XPressEntryForms.frmMuster)?.UnbindImageList()
                    CType(modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy), XPressEntryForms.frmOccupancy)?.UnbindImageList()
                    XPressEntryForms.cSharedClientHelpers.DisposeSharedClientImageList()
                    XPressEntryForms.cSharedClientHelpers.SetupSharedClientImageList(settings)
                End If
            Catch ex As Exception

            End Try

            If frm Is Nothing = False Then
                CType(frm, frmActivity).HandleSettingsChanged(settings)
            End If
            frm = modGuard.GetExistingForm(GUARD_PAGES.AddEditUserLocation)
            If frm Is Nothing = False Then
                CType(frm, XPressEntryForms.frmAddEditInfo).HandleSettingsChanged(settings)
            End If
            ' The guests, host users and guardians pages are all frmHostUsers instances, so each
            ' one is notified separately through the same method.
            frm = modGuard.GetExistingForm(GUARD_PAGES.Guests)
            If frm Is Nothing = False Then
                CType(frm, frmHostUsers).HandleSettingsChanged(settings)
            End If

            frm = modGuard.GetExistingForm(GUARD_PAGES.HostUsers)
            If frm Is Nothing = False Then
                CType(frm, frmHostUsers).HandleSettingsChanged(settings)
            End If
            frm = modGuard.GetExistingForm(GUARD_PAGES.Guardians)
            If frm Is Nothing = False Then
                CType(frm, frmHostUsers).HandleSettingsChanged(settings)
            End If
            frm = modGuard.GetExistingForm(GUARD_PAGES.ViewEvents)
            If frm Is Nothing = False Then
                CType(frm, frmEvents).HandleSettingsChanged(settings)
            End If
            frm = modGuard.GetExistingForm(GUARD_PAGES.ViewMuster)
            If frm Is Nothing = False Then
                CType(frm, XPressEntryForms.frmMuster).HandleSettingsChanged(settings)
            End If

            frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
            If frm Is Nothing = False Then
                CType(frm, XPressEntryForms.frmOccupancy).HandleSettingsChanged(settings)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates the global UDF definitions first, then passes the same list to every open view that
    ''' displays user-defined fields.
    ''' </summary>
    Private Sub UDFsUpdated(lUDFs As List(Of UDFData))
        Dim frm As Form

        UpdateUDFsFromEvent(lUDFs)

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewActivity)
        If frm Is Nothing = False Then
            CType(frm, frmActivity).HandleUDFsChanged(lUDFs)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.AddEditUserLocation)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmAddEditInfo).HandleUDFsChanged(lUDFs)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.Guests)
        If frm Is Nothing = False Then
            CType(frm, frmHostUsers).HandleUDFsChanged(lUDFs)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.HostUsers)
        If frm Is Nothing = False Then
            CType(frm, frmHostUsers).HandleUDFsChanged(lUDFs)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.Guardians)
        If frm Is Nothing = False Then
            CType(frm, frmHostUsers).HandleUDFsChanged(lUDFs)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).HandleUDFsChanged(lUDFs)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewMuster)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmMuster).HandleUDFsChanged(lUDFs)
        End If

    End Sub

    Private Sub DataManagerLoggedEventFromService(sEvent As String, lvl As Ralvaria.Utilities.Logging.LOG_TYPE)
    End Sub

    ''' <summary>
    ''' The muster view refilters its list before refreshing its zone counts, so the counts match
    ''' the refreshed rows. The occupancy view gets a single display update with True.
    ''' </summary>
    Private Sub ZoneOccupanciesChanged()
        Dim frm As Form

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewMuster)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmMuster).FillFilteredMuster()
            CType(frm, XPressEntryForms.frmMuster).UpdateZoneOccupancies()
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).UpdateDisplay(True)
        End If

    End Sub


    Private Sub DataUpdatedFromDataManagerOrImport(ht As Hashtable)
        'no longer used.  will be handled via data object change.  
    End Sub

    ''' <summary>
    ''' Builds the popup text: the current time, the "New Alarm Count: " header, then one line per
    ''' alarm source with its count. Groups appear in the order each source first occurs. For
    ''' example, two notifications from source A and one from source B give the lines "A (2)" then
    ''' "B (1)". Any exception during grouping or naming returns an empty string.
    ''' </summary>
    Public Function GetAlarmPopupMessage(notifications As List(Of AlarmNotificationData)) As String
        Dim sMsg As String

        sMsg = DateTime.Now.ToString & vbCrLf & "New Alarm Count: "
        Try

            ' alarm_source_type is cast to the alarm source enum so that each group key can be
            ' turned into a display name.
            Dim grps = From n As AlarmNotificationData In notifications
                       Group By alarmSource = CType(n.alarm_source_type, Ralvaria.Alarms.modAlarms.ALARM_SOURCE_TYPE) Into Group

            For Each grp In grps
                Dim alarmsource = grp.alarmSource
                Dim iCount = grp.Group.Count
                sMsg &= vbNewLine & Ralvaria.Alarms.modAlarms.GetAlarmSourceName(alarmsource) & " (" & iCount.ToString & ")"
            Next

        Catch ex As Exception
            sMsg = ""
        End Try

        Return sMsg
    End Function
    ''' <summary>
    ''' The MDI host receives the raw notification list and builds its own popup. Without a host
    ''' form, the notification is dropped.
    ''' </summary>
    Public Sub ShowAlarmPopupNotification(notifications As List(Of AlarmNotificationData))
        If g_frmMDIHost Is Nothing = False Then
            g_frmMDIHost.ShowAlarmNotificationPopup(notifications)
        End If

    End Sub
    Public Sub ShowErrorMessage(smsg As String)
        If g_frmMDIHost Is Nothing = False Then
            g_frmMDIHost.ShowErrorMessage(smsg)
        End If

    End Sub
    Public Sub PrintLocalReport(smsg As String)
        If g_frmMDIHost Is Nothing = False Then
            g_frmMDIHost.PrintLocalReport(smsg)
        End If

    End Sub
    ''' <summary>
    ''' Only the occupancy view and the add/edit view react to deletions. Each receives the full
    ''' list and must pick out the types it cares about.
    ''' </summary>
    Private Sub DataObjectsDeletedHandler(lst As List(Of BaseData))
        Dim frm As Form

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).DataObjectsDeletedHandler(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.AddEditUserLocation)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmAddEditInfo).HandleDataDeleted(lst)
        End If
    End Sub

    ''' <summary>
    ''' The occupancy and add/edit views receive the whole changed list. The reader status view is
    ''' fed item by item instead.
    ''' </summary>
    Private Sub DataObjectsChangedHandler(lst As List(Of BaseData))
        Dim frm As Form
        Dim b As BaseData

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).DataObjectsChangedHandler(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.AddEditUserLocation)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmAddEditInfo).HandleDataChanged(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewReaders)
        If frm Is Nothing = False Then
            ' Only ReaderData and DoorData items reach the reader status view; every other
            ' BaseData type in the list is ignored for that view.
            For Each b In lst
                If TypeOf b Is ReaderData Then
                    CType(frm, XPressEntryForms.frmReaderStatus).ReaderChanged(CType(b, ReaderData))
                ElseIf TypeOf b Is DoorData Then
                    CType(frm, XPressEntryForms.frmReaderStatus).DoorChanged(CType(b, DoorData))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The same list of new activity goes to up to five open views; each one decides what to
    ''' display from it.
    ''' </summary>
    Public Sub ActivityCreatedHandler(lst As List(Of ActivityData))
        Dim frm As Form

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewActivity)
        If frm Is Nothing = False Then
            CType(frm, frmActivity).HandleServerActivity(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewEvents)
        If frm Is Nothing = False Then
            CType(frm, frmEvents).HandleServerActivity(lst)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).HandleBadgeActivity(lst)
        End If
        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewMuster)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmMuster).HandleServerActivity(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ListOccupancyChanges)
        If frm Is Nothing = False Then
            CType(frm, frmListOccupancyChanges).HandleServerActivity(lst)
        End If

    End Sub

    ''' <summary>
    ''' Zone changes for users go to the muster, occupancy and occupancy-change views, in that
    ''' order, whenever each is open.
    ''' </summary>
    Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
        Dim frm As Form

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewMuster)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmMuster).UserZoneChangedHandler(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ViewOccupancy)
        If frm Is Nothing = False Then
            CType(frm, XPressEntryForms.frmOccupancy).UserZoneChangedHandler(lst)
        End If

        frm = modGuard.GetExistingForm(GUARD_PAGES.ListOccupancyChanges)
        If frm Is Nothing = False Then
            CType(frm, frmListOccupancyChanges).UserZoneChangedHandler(lst)
        End If

    End Sub

End Module

''' <summary>
''' Orders list items whose Tag holds either UserData or ActivityData. The newest timestamp comes
''' first, then last name and then first name ascending break ties.
''' </summary>
Public Class OccupancyListViewItemComparer
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Decides how Compare reads each item's Tag. True treats it as UserData; anything else treats
    ''' it as ActivityData.
    ''' </summary>
    Dim bIsUserData As Boolean = True
    ''' <summary>
    ''' For UserData, chooses last_seen_timestamp over current_zone_timestamp as the sort time.
    ''' </summary>
    Dim m_bUseLastSeenTimestamp As Boolean = False
    ' Class constructor. By default, sorts in ascending order.
    Public Sub New(t As Type, bLastSeenTimestamp As Boolean)
        ' Only the exact type UserData selects user mode; any other type, including Nothing,
        ' selects activity mode.
        If t Is GetType(UserData) Then
            bIsUserData = True
        Else
            bIsUserData = False
        End If
        m_bUseLastSeenTimestamp = bLastSeenTimestamp
    End Sub

    ''' <summary>
    ''' x and y are read through late-bound Tag access, so each item must expose a Tag holding the
    ''' type chosen in the constructor.
    ''' </summary>
    Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim iResult As Integer
        Dim entry1 As ActivityData
        Dim entry2 As ActivityData
        Dim u1 As UserData
        Dim u2 As UserData
        Dim dDateTime1 As DateTime = DateTime.MinValue
        Dim dDateTime2 As DateTime = DateTime.MinValue

        Dim sFirst1 As String = ""
        Dim sFirst2 As String = ""

        Dim sLast1 As String = ""
        Dim sLast2 As String = ""

        ' Missing names are left as empty strings, so items with no name sort ahead of named items
        ' that have the same timestamp.
        If bIsUserData Then
            u1 = x.Tag
            u2 = y.Tag
            If u1.last_name Is Nothing = False Then sLast1 = u1.last_name
            If u2.last_name Is Nothing = False Then sLast2 = u2.last_name

            If u1.first_name Is Nothing = False Then sFirst1 = u1.first_name
            If u2.first_name Is Nothing = False Then sFirst2 = u2.first_name
            If m_bUseLastSeenTimestamp Then
                ' NullToDate converts a possibly null timestamp to a DateTime before the
                ' comparison.
                dDateTime1 = NullToDate(u1.last_seen_timestamp)
                dDateTime2 = NullToDate(u2.last_seen_timestamp)

            Else
                dDateTime1 = NullToDate(u1.current_zone_timestamp)
                dDateTime2 = NullToDate(u2.current_zone_timestamp)
            End If
        Else
            ' Activity entries carry no names, so two entries with equal timestamps compare as 0.
            entry1 = x.tag
            entry2 = y.tag
            dDateTime1 = NullToDate(entry1.timestamp)
            dDateTime2 = NullToDate(entry2.timestamp)
        End If


        ' Compare the two items.
        If dDateTime1 > dDateTime2 Then
            ' A later time sorts first. For example, x at 10:00 and y at 09:00 gives -1, so x is
            ' placed above y.
            iResult = -1
        ElseIf dDateTime1 = dDateTime2 Then
            ' String comparison here follows the project's Option Compare setting. With equal
            ' timestamps, "Adams" against "Baker" falls through to -1, so Adams comes first.
            If sLast1 > sLast2 Then
                iResult = 1
            ElseIf sLast1 = sLast2 Then
                If sFirst1 > sFirst2 Then
                    iResult = 1
                ElseIf sFirst1 = sFirst2 Then
                    iResult = 0
                Else
                    iResult = -1
                End If
            Else
                iResult = -1
            End If
        Else
            iResult = 1
        End If

        Return iResult
    End Function
End Class
