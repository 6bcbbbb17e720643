Namespace Global.XPressEntryForms

    ''' <summary>The Alarms page.</summary>
    Public Class frmAlarms
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Private m_bUnacknowledgedOnly As Boolean

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, host As Form)
            Me.Text = "Alarms"
        End Sub

        Public Sub SetUnacknowledgedOnly(bUnacknowledgedOnly As Boolean, bReload As Boolean)
            m_bUnacknowledgedOnly = bUnacknowledgedOnly
        End Sub

        Public Sub AlarmEventHandler(lst As List(Of AlarmActivityData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub AlarmsUpdated(lst As List(Of AlarmActivityData))
            Throw New NotImplementedException("issue 6")
        End Sub
    End Class

End Namespace
