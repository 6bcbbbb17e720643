Imports System.Reflection
Imports Ralvaria.Authentication

''' <summary>
''' xUnit builds a new instance of this class for each test and calls Dispose after it, so every
''' test starts with its own environment and cleared globals.
''' </summary>
Public Class SignInTests
    Implements IDisposable

    ''' <summary>
    ''' Creating the environment gives the test a fresh data folder and database. Its Dispose logs
    ''' out, closes open forms and deletes that folder.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
    End Sub

    <Fact>
    Public Sub TheStartOpensTheLoginWindow()
        Dim app As New XPressEntryClient.My.MyApplication
        ' Invoking the non-public OnCreateMainForm through reflection sets MainForm without
        ' running the application's message loop.
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim mainForm = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
        Assert.IsType(Of frmLogin)(mainForm)
    End Sub

    <Fact>
    Public Sub LoggingInOpensTheMainWindowOnTheEnrollPage()
        env.ReadyFirstLogin()
        ' The rows go in as Doe then Brown, so the expected "Brown, Al" first shows that the list
        ' is sorted by last name and displayed as "Last, First".
        env.Sql("INSERT INTO users (first_name, last_name) VALUES ('Jane', 'Doe'), ('Al', 'Brown')")
        Dim frm = env.LogIn("admin", "Secret1!")

        Assert.False(frm.Visible)
        Assert.True(g_frmMDIHost.Visible)
        Assert.Equal("Status: connected", g_frmMDIHost.tsslStatus.Text)
        Assert.Equal("User:admin - Editor Mode", g_frmMDIHost.UserToolStripMenuItem.Text)
        Assert.Equal(13, g_frmMDIHost.SwitchViewToolStripMenuItem.DropDownItems.Count)
        Dim enroll = CType(modGuard.GetExistingForm(GUARD_PAGES.HOSTED_ENROLL), frmHostUsers)
        Assert.Same(enroll, g_frmMDIHost.DockPanel1.ActiveDocument)
        Assert.Equal({"Brown, Al", "Doe, Jane"}, enroll.lstRecords.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndTheLoginWindowStays()
        env.ReadyFirstLogin()
        ' The answerer presses OK on the error box and records its text. Single() fails if no
        ' modal window appeared or if more than one did.
        Using answers As New ModalAnswerer(ModalAnswerer.Reply(DialogResult.OK))
            Dim frm = env.LogIn("admin", "wrong")
            Assert.True(frm.Visible)
            Assert.Equal("Login failed: Invalid login name or password", answers.Texts.Single())
        End Using
        ' The previous test's Dispose reset the host to Nothing, so Nothing here means the failed
        ' login never created it.
        Assert.Null(g_frmMDIHost)
    End Sub

    <Fact>
    Public Sub TheFirstLoginChoosesANewPasswordAndTheNextSignInTakesIt()
        ' ReadyFirstLogin is not called, so logging in as "admin"/"admin" is expected to open the
        ' reset window, which this answer fills in and confirms.
        Dim choose = Sub(f As Form)
                         Dim reset = CType(f, frmResetPassword)
                         reset.txtNewPassword.Text = "Fresh1!"
                         reset.txtConfirmPassword.Text = "Fresh1!"
                         reset.btnConfirmResetPassword.PerformClick()
                     End Sub
        Using New ModalAnswerer(choose)
            env.LogIn("admin", "admin")
        End Using
        Assert.True(g_frmMDIHost.Visible)
        Dim row = env.Sql("SELECT * FROM logins WHERE name = 'admin'").Rows(0)
        ' Comparing against a fresh hash of the same text relies on HashPassword giving the same
        ' value for the same input.
        Assert.Equal(HashPassword("Fresh1!"), row("password_hash"))
        Assert.False(CBool(row("must_change_password")))
        Dim sErr As String = ""
        Assert.NotNull(SignIn("localhost", "admin", "Fresh1!", sErr))
        Assert.Null(SignIn("localhost", "admin", "admin", sErr))
    End Sub

    <Fact>
    Public Sub ThePasswordRulesRefuseEachBadPasswordWithItsMessage()
        env.ReadyFirstLogin()
        Dim login As New frmLogin
        login.Show()
        Dim sErr As String = ""
        CreateOrUpdateXPEAPIServiceObject("localhost", SignIn("localhost", "admin", "Secret1!", sErr), False, "", False)
        ' A new form is used for each attempt, so the label's visibility from an earlier attempt
        ' cannot carry over into "saved".
        Dim attempt = Function(sNew As String, sConfirm As String) As String
                          Using frm As New frmResetPassword(g_cXPEAPIService, 1)
                              frm.Show()
                              frm.txtNewPassword.Text = sNew
                              frm.txtConfirmPassword.Text = sConfirm
                              frm.btnConfirmResetPassword.PerformClick()
                              Return If(frm.lblInvalidPassword.Visible, frm.lblInvalidPassword.Text, "saved")
                          End Using
                      End Function
        ' A single space counts as empty. The checks then run as length (3 < 4), then match.
        Assert.Equal("Can not set password to empty", attempt(" ", " "))
        Assert.Equal("Password must be at least 4 characters", attempt("abc", "abc"))
        Assert.Equal("Passwords Don't Match", attempt("abcd", "abce"))
        Assert.Equal("saved", attempt("abcd", "abcd"))

        env.Sql("UPDATE settings SET BEnforceStrictPassword = 1")
        ' "Ab1!" has every character class but only 4 characters, so the 8-character minimum fails
        ' first. "abcdefgh1" lacks an uppercase letter and a symbol, while "Abcdefg1_" has all
        ' four classes and 9 characters.
        Assert.Equal("Password must be at least 8 characters", attempt("Ab1!", "Ab1!"))
        Assert.Equal("Password must contain an uppercase letter, a lowercase letter, a digit and a symbol", attempt("abcdefgh1", "abcdefgh1"))
        Assert.Equal("saved", attempt("Abcdefg1_", "Abcdefg1_"))
    End Sub
End Class
