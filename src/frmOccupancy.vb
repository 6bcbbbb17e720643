Namespace Global.XPressEntryForms

    ''' <summary>The Occupancy page.</summary>
    Public Class frmOccupancy
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Event GenerateLocalReport(smsg As String)

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, udfs As List(Of UDFData),
                       appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Occupancy"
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

        Public Sub UpdateDisplay(bForce As Boolean)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub DataObjectsDeletedHandler(lst As List(Of BaseData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub DataObjectsChangedHandler(lst As List(Of BaseData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub HandleBadgeActivity(lst As List(Of ActivityData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            Throw New NotImplementedException("issue 6")
        End Sub
    End Class

End Namespace
