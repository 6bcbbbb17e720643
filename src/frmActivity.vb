Namespace Global.XPressEntryForms

    ''' <summary>The Activity page.</summary>
    Public Class frmActivity
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))
            Me.Text = "Activity"
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub FilterByUser(userId As Integer)
            Throw New NotImplementedException("issue 5")
        End Sub
    End Class

End Namespace
