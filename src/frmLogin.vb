Imports Ralvaria.Authentication

''' <summary>
''' The program's start: signs a login in on the service named in default_settings.ini and shows
''' the main window.
''' </summary>
Public Class frmLogin

    ''' <summary>
    ''' Publishes this form in g_frmLogin when it loads.
    ''' </summary>
    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_frmLogin = Me
    End Sub

    Public Function GetLocalizedResource(sInput As String) As String
        ' Gives an empty string rather than Nothing when the resources hold no entry of that name
        ' for My.Resources.Culture.
        Return If(My.Resources.ResourceManager.GetString(sInput, My.Resources.Culture), "")
    End Function

    Public Sub UpdateServiceStatus(bConnected As Boolean, sMsg As String)
        ' Calls from another thread are posted to the UI thread with BeginInvoke, so the label
        ' changes after this call returns. For example (False, "x") shows "Status: not connected -
        ' x".
        If InvokeRequired Then
            BeginInvoke(New Action(Of Boolean, String)(AddressOf UpdateServiceStatus), bConnected, sMsg)
            Return
        End If
        lblStatus.Text = "Status: " & If(bConnected, "connected", "not connected") & If(String.IsNullOrEmpty(sMsg), "", " - " & sMsg)
    End Sub

    Public Sub ShowAfterLogout()
        txtPassword.Text = ""
        UpdateServiceStatus(False, "")
        Show()
        BringToFront()
    End Sub

    Private Sub btnServiceSetup_Click(sender As Object, e As EventArgs) Handles btnServiceSetup.Click
        If g_frmServiceSetup Is Nothing Then g_frmServiceSetup = New frmServiceSetup
        g_frmServiceSetup.Show()
        g_frmServiceSetup.BringToFront()
    End Sub

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim sErr As String = ""
        Dim ht As Hashtable = LoadGlobalINIValuesIntoHT(sErr)
        ' Stops before any sign-in when the INI values cannot be loaded or name no
        ' SynchronizerMachineName.
        If ht Is Nothing OrElse ht("SynchronizerMachineName") Is Nothing Then
            UpdateServiceStatus(False, "set up the service first")
            MsgBox("The service is not set up. " & sErr)
            Return
        End If
        Dim sMachineName As String = ht("SynchronizerMachineName")
        Dim sCertID As String = If(ht("ServiceCertificateIdentity"), "")

        Dim res As LoginResult = SignIn(sMachineName, txtUserName.Text, txtPassword.Text, sErr)
        If res Is Nothing Then
            MsgBox("Login failed: " & sErr)
            Return
        End If
        ' The certificate flag is True only when a ServiceCertificateIdentity value is set.
        CreateOrUpdateXPEAPIServiceObject(sMachineName, res, sCertID <> "", sCertID)
        UpdateServiceStatus(True, "")

        If res.MustChangePassword Then
            Using frm As New frmResetPassword(g_cXPEAPIService, res.LoginID)
                frm.lblExpiredMessage.Text = "You must choose a new password."
                ' Cancelling the password change clears the login and leaves this form open.
                If frm.ShowDialog(Me) <> DialogResult.OK Then
                    LoggedInUser.ClearLogin()
                    Return
                End If
            End Using
        End If

        txtPassword.Text = ""
        Hide()
        ShowApplication()
        ' If ShowApplication leaves no visible main window, this form comes back with its password
        ' and status cleared.
        If g_frmMDIHost Is Nothing OrElse Not g_frmMDIHost.Visible Then ShowAfterLogout()
    End Sub
End Class
