Namespace Global.XPressEntryForms

    ''' <summary>The ListOccupancyChanges page: each activity and zone change as it arrives, newest first.</summary>
    Public Class frmListOccupancyChanges
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Friend ReadOnly lvChanges As ListView = cSharedClientHelpers.NewListView("Time", "User", "Zone")

        Public Sub New()
            Me.Text = "Occupancy Changes"
            Controls.Add(lvChanges)
        End Sub

        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            AddChanges(lst.Select(Function(a) New Object() {a.timestamp, a.user_id, a.zone_id}))
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            AddChanges(lst.Select(Function(z) New Object() {z.timestamp, z.user_id, z.zone_id}))
        End Sub

        ''' <summary>Adds a row a change: its time, user id and zone id.</summary>
        Private Sub AddChanges(changes As IEnumerable(Of Object()))
            OnUIThread(Me, Sub()
                               For Each c In changes.ToList()
                                   lvChanges.Items.Insert(0, New ListViewItem({TimeText(c(0)), CStr(c(1)), CStr(c(2))}))
                               Next
                           End Sub)
        End Sub
    End Class

End Namespace
