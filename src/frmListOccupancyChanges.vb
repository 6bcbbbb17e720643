Namespace Global.XPressEntryForms

    ''' <summary>The ListOccupancyChanges page.</summary>
    Public Class frmListOccupancyChanges
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent


        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            Throw New NotImplementedException("issue 6")
        End Sub
    End Class

End Namespace
