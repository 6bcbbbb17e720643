Namespace Global.XPressEntryForms

    ''' <summary>The AddEditInfo page.</summary>
    Public Class frmAddEditInfo
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Event CloseError()
        Public Event ViewUserHistory(userId As Integer)

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, iClientReaderID As Integer,
                       sClientReaderName As String, oArg5 As Object, udfs As List(Of UDFData), appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Add/Edit Info"
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleDataDeleted(lst As List(Of BaseData))
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Sub HandleDataChanged(lst As List(Of BaseData))
            Throw New NotImplementedException("issue 5")
        End Sub
    End Class

End Namespace
