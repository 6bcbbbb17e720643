''' <summary>
''' Sets the service's machine name and certificate identity, saved as default_settings.ini:
''' line 1 the connection type and string, line 2 the method and machine name, line 3 the identity.
''' </summary>
Public Class frmServiceSetup

    ''' <summary>
    ''' Fills the boxes from the saved file; any key the file lacks gives Nothing and shows as an
    ''' empty box, and when the file cannot be read (missing, or a first line without a comma) the
    ''' boxes keep their text and sErr is not shown.
    ''' </summary>
    Private Sub frmServiceSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sErr As String = ""
        Dim ht As Hashtable = LoadGlobalINIValuesIntoHT(sErr)
        If ht IsNot Nothing Then
            txtMachineName.Text = If(ht("SynchronizerMachineName"), "")
            txtCertificateIdentity.Text = If(ht("ServiceCertificateIdentity"), "")
        End If
    End Sub

    Private Sub frmServiceSetup_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        g_frmServiceSetup = Nothing
    End Sub

    Public Sub UpdateServiceStatus(bConnected As Boolean, sMsg As String)
        ' Calls from other threads are posted to the UI thread with the same arguments and return
        ' at once, so the label changes later.
        If InvokeRequired Then
            BeginInvoke(New Action(Of Boolean, String)(AddressOf UpdateServiceStatus), bConnected, sMsg)
            Return
        End If
        ' For example, (False, "timeout") shows "Status: not connected - timeout"; an empty or
        ' Nothing message adds no dash.
        lblStatus.Text = "Status: " & If(bConnected, "connected", "not connected") & If(String.IsNullOrEmpty(sMsg), "", " - " & sMsg)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sErr As String = ""
        Dim sMachineName As String = txtMachineName.Text.Trim()
        ' The machine name goes on both the first and second lines, so a later read gives it as
        ' both ConnectionString and SynchronizerMachineName; the identity is the third line.
        ' Passing True replaces any existing file.
        Dim sText As String = "Service," & sMachineName & vbCrLf & "Service," & sMachineName & vbCrLf & txtCertificateIdentity.Text.Trim() & vbCrLf
        If Not CreateAndSaveGlobalINIIfNotExists(True, sText, sErr) Then
            MsgBox("Could not save the service settings: " & sErr)
            Return
        End If
        ' The saved service is tried at once, and the result shows as the status.
        Try
            ' The settings read tests the saved name, and any exception, from the constructor or
            ' the read, shows as ERR_OTHER with its message.
            Using svc As New XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface(sMachineName, Nothing, "Guard Application", False, "", False,
                                                                                            XPEApplicationServiceInterface.XPE_API_CLIENT.GuardClient)
                svc.GetSettingsData()
            End Using
            modServiceInterface.UpdateServiceStatus(True, XPressEntry.modXPEDataTypes.CONNECTION_STATUS.CONNECTED, "")
        Catch ex As Exception
            modServiceInterface.UpdateServiceStatus(False, XPressEntry.modXPEDataTypes.CONNECTION_STATUS.ERR_OTHER, ex.Message)
        End Try
    End Sub
End Class
