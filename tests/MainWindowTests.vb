Imports System.IO
Imports System.Reflection
Imports Ralvaria.Authentication
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>Service setup, the main window, its layout, logging out and errors.</summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own TestEnvironment, and Dispose releases it when the test ends. Nothing
    ''' in env is shared between tests.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test. ReadyFirstLogin therefore runs
    ''' before each test body, so every test can call env.LogIn straight away.
    ''' </summary>
    Public Sub New()
        env.ReadyFirstLogin()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the Switch View dropdown texts in menu order. It reads the global g_frmMDIHost, so
    ''' it only works while the main window exists.
    ''' </summary>
    Private Shared Function MenuTexts() As String()
        Return g_frmMDIHost.SwitchViewToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' Single throws when no item, or more than one item, has the text. A missing or duplicated
    ''' menu entry therefore fails the test here rather than clicking something else.
    ''' </summary>
    Private Shared Sub ClickMenu(sText As String)
        g_frmMDIHost.SwitchViewToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = sText).PerformClick()
    End Sub

    ''' <summary>
    ''' The type names are sorted so the assertions do not depend on docking order. Duplicates are
    ''' kept: the layout test expects two frmGuard entries.
    ''' </summary>
    Private Shared Function PageTypes() As String()
        Return g_frmMDIHost.DockPanel1.Contents.Select(Function(c) c.GetType().Name).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub ServiceSetupFromTheMainWindowLogsOutAndSavesTheMachine()
        ' Clicking Service Setup is expected to close the main window and log out, which resets
        ' LoginID to -1. The setup form then opens beside a visible login form, prefilled with
        ' localhost.
        env.LogIn("admin", "Secret1!")
        g_frmMDIHost.ServiceSetupToolStripMenuItem.PerformClick()
        Assert.Null(g_frmMDIHost)
        Assert.Equal(-1, LoggedInUser.LoginID())
        Assert.True(g_frmLogin.Visible)
        Dim setup = g_frmServiceSetup
        Assert.True(setup.Visible)
        Assert.Equal("localhost", setup.txtMachineName.Text)

        ' Saving an unreachable machine writes three lines. The first two carry the "Service,"
        ' prefix and the machine name; the third is the certificate identity. Both the setup label
        ' and the login label must then report not connected, so one save updates the status in
        ' both windows.
        setup.txtMachineName.Text = "elsewhere.invalid"
        setup.txtCertificateIdentity.Text = "cert-9"
        setup.btnSave.PerformClick()
        Assert.Equal({"Service,elsewhere.invalid", "Service,elsewhere.invalid", "cert-9"}, File.ReadAllLines(Path.Combine(env.Folder, "default_settings.ini")))
        Assert.StartsWith("Status: not connected", setup.lblStatus.Text)
        Assert.StartsWith("Status: not connected", g_frmLogin.lblStatus.Text)

        ' Saving localhost again reconnects. Closing the form clears the global g_frmServiceSetup
        ' reference.
        setup.txtMachineName.Text = "localhost"
        setup.btnSave.PerformClick()
        Assert.Equal("Status: connected", setup.lblStatus.Text)
        setup.Close()
        Assert.Null(g_frmServiceSetup)
    End Sub

    <Fact>
    Public Sub EnterSubmitsAndEscapeCloses()
        Dim login = env.LogIn("admin", "Secret1!")
        ' OnKeyPress is protected, so reflection invokes it to simulate typing. ChrW(13) is Enter
        ' and ChrW(27) is Escape.
        Dim press = Sub(txt As TextBox, c As Char) GetType(TextBox).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(txt, {New KeyPressEventArgs(c)})
        Using frm As New frmResetPassword(g_cXPEAPIService, LoggedInUser.LoginID())
            frm.Show()
            frm.txtNewPassword.Text = "abcd"
            frm.txtConfirmPassword.Text = "abcd"
            ' Enter in the confirm box, with both boxes matching, must close the form with OK.
            press(frm.txtConfirmPassword, ChrW(13))
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Using frm As New frmResetPassword(g_cXPEAPIService, LoggedInUser.LoginID())
            frm.Show()
            ' Escape hides the second form with Cancel. The final hash check proves the stored
            ' password is still the one submitted by the first form.
            press(frm.txtNewPassword, ChrW(27))
            Assert.False(frm.Visible)
            Assert.Equal(DialogResult.Cancel, frm.DialogResult)
        End Using
        Assert.Equal(HashPassword("abcd"), env.Sql("SELECT password_hash FROM logins WHERE name = 'admin'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SwitchViewListsTheEnabledPagesAndOpensEachOnce()
        ' Two pages are enabled and the startup page is 0. The menu lists exactly those two, but
        ' sign-in opens only the startup page.
        env.Sql("UPDATE logins SET enabled_pages = '8,0', startup_page = 0")
        env.LogIn("admin", "Secret1!")
        Assert.Equal({"Activity", "Enroll"}, MenuTexts())
        Assert.Equal({"frmActivity"}, PageTypes())

        ' Clicking Enroll a second time must not open another page. Afterwards there is still one
        ' frmHostUsers, it is the active document because it was clicked last, and Activity stays
        ' docked as a document.
        ClickMenu("Enroll")
        ClickMenu("Activity")
        ClickMenu("Enroll")
        Assert.Equal({"frmActivity", "frmHostUsers"}, PageTypes())
        Assert.IsType(Of frmHostUsers)(g_frmMDIHost.DockPanel1.ActiveDocumentPane.ActiveContent)
        Assert.Equal(DockState.Document, CType(modGuard.GetExistingForm(GUARD_PAGES.ACTIVITY), DockContent).DockState)
    End Sub

    <Fact>
    Public Sub TheLayoutComesBackAtTheNextSignInAndALockedOneCannotBeChanged()
        env.LogIn("admin", "Secret1!")
        ' Three more pages are opened. The window is then closed answering No to exit and Yes to
        ' log out, and that path must save the layout for the next sign-in.
        ClickMenu("Activity")
        ClickMenu("Visitor")
        ClickMenu("Issue Badges")
        Using New ModalAnswerer(ModalAnswerer.Reply(DialogResult.No), ModalAnswerer.Reply(DialogResult.Yes))
            g_frmMDIHost.Close()
        End Using
        Assert.Null(g_frmMDIHost)

        ' The layout is locked before signing in again. A ModalAnswerer with no replies records
        ' any dialog, and the Empty check shows that sign-in asks nothing.
        env.Sql("UPDATE logins SET layout_locked = 1")
        g_frmLogin.txtPassword.Text = "Secret1!"
        Using answers As New ModalAnswerer()
            g_frmLogin.btnLogin.PerformClick()
            Assert.Empty(answers.Texts)
        End Using
        Assert.Equal({"frmActivity", "frmGuard", "frmGuard", "frmHostUsers"}, PageTypes())
        Dim hosted = Function(gp As GUARD_PAGES) CType(modGuard.GetExistingForm(gp), frmHostUsers)
        ' Each restored page keeps its title and the child form it hosts. Issue Badges hosts
        ' frmEnroll, just as Enroll does.
        Assert.Equal({"Enroll frmEnroll", "Visitor frmVisitor", "Issue Badges frmEnroll"}, {GUARD_PAGES.HOSTED_ENROLL, GUARD_PAGES.GUARD, GUARD_PAGES.ISSUE_BADGES}.Select(
                     Function(gp) hosted(gp).Text & " " & hosted(gp).GetChildForm().GetType().Name))
        ' With the layout locked, no docked content may show or allow a close button, and the
        ' panel forbids end-user docking.
        For Each dc As DockContent In g_frmMDIHost.DockPanel1.Contents
            Assert.False(dc.CloseButton)
            Assert.False(dc.CloseButtonVisible)
        Next
        Assert.False(g_frmMDIHost.DockPanel1.AllowEndUserDocking)
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowAsksToExitThenToLogOut()
        env.LogIn("admin", "Secret1!")
        ' Closing asks two questions in this order: exit, then log out. Answering No to both keeps
        ' the window open and the session active with LoginID 1.
        Using answers As New ModalAnswerer(ModalAnswerer.Reply(DialogResult.No), ModalAnswerer.Reply(DialogResult.No))
            g_frmMDIHost.Close()
            Assert.Equal({"Exit XPressEntry Client?", "Would you like to log out?"}, answers.Texts)
        End Using
        Assert.True(g_frmMDIHost.Visible)
        Assert.Equal(1, LoggedInUser.LoginID())

        ' Answering No to exit and Yes to log out releases the main window, the service object and
        ' the hosted pages, then shows the login form again.
        Using New ModalAnswerer(ModalAnswerer.Reply(DialogResult.No), ModalAnswerer.Reply(DialogResult.Yes))
            g_frmMDIHost.Close()
        End Using
        Assert.Null(g_frmMDIHost)
        Assert.Null(g_cXPEAPIService)
        Assert.Null(modGuard.GetExistingForm(GUARD_PAGES.HOSTED_ENROLL))
        Assert.True(g_frmLogin.Visible)

        g_frmLogin.txtPassword.Text = "Secret1!"
        g_frmLogin.btnLogin.PerformClick()
        ' The login form is kept before closing, because the exit path may dispose it. Only one
        ' reply is supplied, and Yes to exit must set g_bExitApp.
        Dim login = g_frmLogin
        Using New ModalAnswerer(ModalAnswerer.Reply(DialogResult.Yes))
            g_frmMDIHost.Close()
        End Using
        Assert.True(g_bExitApp)
        Assert.True(login.IsDisposed OrElse Not login.Visible)
    End Sub

    <Fact>
    Public Sub ErrorsShowInTheErrorBoxAndStatusReachesTheVisibleWindows()
        env.LogIn("admin", "Secret1!")
        ' DisplayError shows the error panel with the text. The close button hides the panel and
        ' empties the text.
        DisplayError("Reader offline")
        Assert.True(g_frmMDIHost.pnlError.Visible)
        Assert.Equal("Reader offline", g_frmMDIHost.rtbErrorMessage.Text)
        g_frmMDIHost.btnCloseError.PerformClick()
        Assert.False(g_frmMDIHost.pnlError.Visible)
        Assert.Equal("", g_frmMDIHost.rtbErrorMessage.Text)

        modServiceInterface.ShowErrorMessage("Service says no")
        ' These module calls reach the window through queued work. DoEvents must run before the
        ' asserts, or the old text would still show.
        Application.DoEvents()
        Assert.Equal("Service says no", g_frmMDIHost.rtbErrorMessage.Text)

        modServiceInterface.UpdateServiceStatus(False, XPressEntry.modXPEDataTypes.CONNECTION_STATUS.DISCONNECTED, "database lost")
        Application.DoEvents()
        ' The reason follows " - " in the main window's status. The login form is hidden here and
        ' keeps "Status: connected", so the status goes only to visible windows.
        Assert.Equal("Status: not connected - database lost", g_frmMDIHost.tsslStatus.Text)
        Assert.Equal("Status: connected", g_frmLogin.lblStatus.Text)
    End Sub
End Class
