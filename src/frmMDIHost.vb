''' <summary>
''' The main window: the pages dock in DockPanel1 as document tabs; the Switch View menu opens them.
''' </summary>
Public Class frmMDIHost

    Private Sub frmMDIHost_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLoggedInInfo(UserToolStripMenuItem)
    End Sub

    Public Sub UpdateServiceStatus(bConnected As Boolean, sMsg As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of Boolean, String)(AddressOf UpdateServiceStatus), bConnected, sMsg)
            Return
        End If
        tsslStatus.Text = "Status: " & If(bConnected, "connected", "not connected") & If(String.IsNullOrEmpty(sMsg), "", " - " & sMsg)
    End Sub

    Public Sub OpenErrorMsg(sMsg As String, logType As Ralvaria.Utilities.Logging.LOG_TYPE)
        rtbErrorMessage.Text = sMsg
        pnlError.Visible = True
    End Sub

    Public Sub CloseErrorMsg()
        pnlError.Visible = False
    End Sub

    Public Sub ShowErrorMessage(smsg As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf ShowErrorMessage), smsg)
            Return
        End If
        OpenErrorMsg(smsg, Ralvaria.Utilities.Logging.LOG_TYPE.ERROR)
    End Sub

    Public Sub ShowAlarmNotificationPopup(notifications As List(Of AlarmNotificationData))
        Throw New NotImplementedException("issue 6")
    End Sub

    Public Sub PrintLocalReport(smsg As String)
        Throw New NotImplementedException("issue 6")
    End Sub

    Private Sub btnCloseError_Click(sender As Object, e As EventArgs) Handles btnCloseError.Click
        modGuard.CloseErrorMsg()
    End Sub

    Private Sub ServiceSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServiceSetupToolStripMenuItem.Click
        ShowForm(GUARD_PAGES.SERVICE_SETUP)
    End Sub
End Class
