Imports System.IO
Imports System.Reflection
Imports XPressEntryAPIServiceInterface

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own data folder and service database, with the service set up at localhost;
''' Dispose logs out and closes what the test left open.
''' </summary>
Public Class TestEnvironment
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "xpe-tests-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("XPE_APPDATA", Folder)
        Environment.SetEnvironmentVariable("XPE_DB", Path.Combine(Folder, "test.db"))
        XPressEntryClient.My.MySettings.Default.FormLocations = ""
        ' The tests poll by calling Poll(), never on the timer.
        cXPressEntryAPIServiceInterface.PollIntervalMs = Threading.Timeout.Infinite
        Dim sErr As String = ""
        CreateAndSaveGlobalINIIfNotExists(True, "Service,localhost" & vbCrLf & "Service,localhost" & vbCrLf, sErr)
    End Sub

    Public Function Sql(sSql As String, ParamArray args As Object()) As DataTable
        Return XPEDatabase.Query(sSql, args)
    End Function

    ''' <summary>The schema's first login with its password chosen already.</summary>
    Public Sub ReadyFirstLogin(Optional sPassword As String = "Secret1!")
        XPEDatabase.Exec("UPDATE logins SET password_hash = @p0, must_change_password = 0 WHERE name = 'admin'", Ralvaria.Authentication.HashPassword(sPassword))
    End Sub

    ''' <summary>Signs in through the login window as a user does.</summary>
    Public Function LogIn(sName As String, sPassword As String) As frmLogin
        Dim frm As New frmLogin
        frm.Show()
        frm.txtUserName.Text = sName
        frm.txtPassword.Text = sPassword
        frm.btnLogin.PerformClick()
        Application.DoEvents()
        Return frm
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        g_bLoggingOut = True
        g_bExitApp = False
        If g_frmLogin IsNot Nothing AndAlso g_frmLogin.IsDisposed Then g_frmLogin = New frmLogin
        If g_frmLogin IsNot Nothing Then modGuard.LogOut()
        If g_cXPEAPIService IsNot Nothing Then g_cXPEAPIService.Dispose()
        g_cXPEAPIService = Nothing
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        g_frmLogin = Nothing
        g_frmMDIHost = Nothing
        g_frmServiceSetup = Nothing
        XPEDatabase.Close()
        Try
            Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Answers the modal windows a test expects, in order: each new one is handed to the next answer.
''' </summary>
Public Class ModalAnswerer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly m_Answers As Queue(Of Action(Of Form))
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private WithEvents m_Timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers As Action(Of Form)())
        m_Answers = New Queue(Of Action(Of Form))(answers)
        m_Timer.Start()
    End Sub

    ''' <summary>Closes a message box (or any dialog) with the given result.</summary>
    Public Shared Function Reply(result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    ''' <summary>A message box's text, or a window's title.</summary>
    Public Shared Function TextOf(f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

    Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible AndAlso Not m_Seen.Contains(x)).ToList()
            m_Seen.Add(f)
            Texts.Add(TextOf(f))
            If m_Answers.Count > 0 Then m_Answers.Dequeue()(f) Else f.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
    End Sub
End Class
