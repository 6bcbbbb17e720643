Namespace Global.XPressEntryForms

    ''' <summary>The Events page: the events, and below them the activity of the one selected, newest first.</summary>
    Public Class frmEvents
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Friend WithEvents lvEvents As ListView = cSharedClientHelpers.NewListView("Event", "Time")
        Friend lvActivity As ListView = cSharedClientHelpers.NewListView("Time", "", "Reader", "Description")
        Private ReadOnly m_Api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Events"
            m_Api = api
            lvEvents.Dock = DockStyle.Top
            lvEvents.Height = 160
            Controls.AddRange({lvActivity, New Splitter With {.Dock = DockStyle.Top}, lvEvents})
            ' With a handle from the start, InvokeRequired tells the poll timer's thread apart.
            CreateHandle()
            HandleSettingsChanged(settings)
            LoadEvents()
        End Sub

        ''' <summary>The event changed, came or went: the list is read again, keeping the selection.</summary>
        Public Sub HandleEventModified(iEventID As Integer)
            OnUIThread(Me, AddressOf LoadEvents)
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            OnUIThread(Me, Sub() lvActivity.Columns(1).Text = String.Join(", ", cSharedClientHelpers.NameCaptions(settings)))
        End Sub

        ''' <summary>Adds the selected event's activity to the top of its list.</summary>
        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            OnUIThread(Me, Sub()
                               Dim iID = SelectedEventID()
                               For Each a In lst.Where(Function(x) iID > 0 AndAlso x.event_id = iID)
                                   cSharedClientHelpers.AddActivity(lvActivity, a)
                               Next
                           End Sub)
        End Sub

        Private Function SelectedEventID() As Integer
            Return If(lvEvents.SelectedItems.Count = 0, -1, CType(lvEvents.SelectedItems(0).Tag, EventData).id)
        End Function

        Private Sub LoadEvents()
            Dim iID = SelectedEventID()
            lvEvents.Items.Clear()
            For Each ev In m_Api.GetRows(Of EventData)("1 = 1")
                lvEvents.Items.Add(New ListViewItem({ev.name, ev.timestamp?.ToLocalTime().ToString()}) With {.Tag = ev}).Selected = ev.id = iID
            Next
            ' Mono's Clear raises no SelectedIndexChanged, so the activity of an event no longer selected
            ' is cleared here.
            If SelectedEventID() = -1 Then lvActivity.Items.Clear()
        End Sub

        Private Sub lvEvents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvEvents.SelectedIndexChanged
            lvActivity.Items.Clear()
            If SelectedEventID() > 0 Then HandleServerActivity(m_Api.GetRows(Of ActivityData)("x.event_id = @p0", SelectedEventID()))
        End Sub
    End Class

End Namespace
