Namespace Global.XPressEntryForms

    ''' <summary>The ReaderStatus page.</summary>
    Public Class frmReaderStatus
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public WithEvents SwitchViewToolStripMenuItem As New ToolStripMenuItem("Switch View")
        Public WithEvents StatusStrip1 As New StatusStrip

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Reader Status"
            Dim mnu As New MenuStrip
            mnu.Items.Add(SwitchViewToolStripMenuItem)
            Me.Controls.Add(StatusStrip1)
            Me.Controls.Add(mnu)
        End Sub

        Public Sub ReaderStreamConnected(rData As ReaderData)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub ReaderStreamDisconnected(rData As ReaderData)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub ReaderChanged(r As ReaderData)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub ReaderStatusChanged(lst As List(Of ReaderStatusData))
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub ReaderLocationUpdated(readerLocationdata As ReaderLocationData)
            Throw New NotImplementedException("issue 6")
        End Sub

        Public Sub DoorChanged(d As DoorData)
            Throw New NotImplementedException("issue 6")
        End Sub
    End Class

End Namespace
