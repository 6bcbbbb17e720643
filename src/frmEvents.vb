Namespace Global.XPressEntryForms

    ''' <summary>The Events page.</summary>
    Public Class frmEvents
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Events"
        End Sub

        Public Sub HandleEventModified(iEventID As Integer)
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            Throw New NotImplementedException("issue 5")
        End Sub
    End Class

End Namespace
