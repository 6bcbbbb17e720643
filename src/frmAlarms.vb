Imports XPressEntryClient

Namespace Global.XPressEntryForms

    ''' <summary>The Alarms page: the alarms, newest first, kept up to date from the service's alarm events.</summary>
    Public Class frmAlarms
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        ''' <summary>
        ''' False until SetUnacknowledgedOnly is called, so every alarm the service returns is
        ''' listed.
        ''' </summary>
        Private m_bUnacknowledgedOnly As Boolean
        Private ReadOnly m_api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface
        Friend ReadOnly lvAlarms As ListView = cSharedClientHelpers.NewListView("Time", "Source", "Description", "Acknowledged")

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, host As Form)
            Me.Text = "Alarms"
            m_api = api
            Controls.Add(lvAlarms)
        End Sub

        ''' <summary>
        ''' The first read from the service happens when the page loads, not when it is constructed.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadAlarms()
        End Sub

        ''' <summary>With bUnacknowledgedOnly acknowledged alarms leave the list; bReload reads the list again.</summary>
        Public Sub SetUnacknowledgedOnly(bUnacknowledgedOnly As Boolean, bReload As Boolean)
            m_bUnacknowledgedOnly = bUnacknowledgedOnly
            If bReload Then LoadAlarms()
        End Sub

        Private Sub LoadAlarms()
            Dim sErr As String = ""
            ' Nothing means the read failed. The rows already shown are left as they are, and only
            ' the error is shown.
            Dim lst = m_api.GetAlarms(m_bUnacknowledgedOnly, sErr)
            If lst Is Nothing Then
                DisplayError("Could not read the alarms: " & sErr)
                Return
            End If
            ' The list is emptied before the fresh rows go in, so alarms the service no longer
            ' returns drop out.
            lvAlarms.Items.Clear()
            AlarmsUpdated(lst)
        End Sub

        ''' <summary>
        ''' Alarm events from the service go through the same path as a full load. The work is done
        ''' through OnUIThread.
        ''' </summary>
        Public Sub AlarmEventHandler(lst As List(Of AlarmActivityData))
            AlarmsUpdated(lst)
        End Sub

        ''' <summary>Each alarm's row is replaced or added first; a deleted one, or an acknowledged one while only unacknowledged show, is removed.</summary>
        Public Sub AlarmsUpdated(lst As List(Of AlarmActivityData))
            OnUIThread(Me, Sub()
                               For Each a In lst
                                   Dim item As ListViewItem = Nothing
                                   ' item stays Nothing for a deleted alarm, or for an
                                   ' acknowledged one while the filter is on. That is the case in
                                   ' which SetRow takes the row away.
                                   If Not a.deleted_at.HasValue AndAlso Not (m_bUnacknowledgedOnly AndAlso a.acknowledged) Then
                                       item = New ListViewItem({TimeText(a.timestamp), Ralvaria.Alarms.modAlarms.GetAlarmSourceName(CType(a.alarm_source_type, Ralvaria.Alarms.modAlarms.ALARM_SOURCE_TYPE)),
                                                               a.description, If(a.acknowledged, "Yes", "No")}) With {.Tag = a}
                                   End If
                                   ' Rows are keyed by the alarm id as text, so a repeated event
                                   ' for the same alarm updates its one row instead of adding
                                   ' another.
                                   SetRow(lvAlarms, CStr(a.id), item, True)
                               Next
                           End Sub)
        End Sub
    End Class

End Namespace
