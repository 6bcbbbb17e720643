Namespace Global.XPressEntryForms

    ''' <summary>The Muster page.</summary>
    Public Class frmMuster
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, iClientReaderID As Integer,
                       sClientReaderName As String, oArg5 As Object, udfs As List(Of UDFData), appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Muster"
        End Sub

        Public Sub UnbindImageList()
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub FillFilteredMuster()
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub UpdateZoneOccupancies()
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            Throw New NotImplementedException("issue 6")
        End Sub
    End Class

End Namespace
