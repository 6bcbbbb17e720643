' Dialog for setting a new password on one login record. The constructor stores the API, the
' settings and the login id, and presets the result to Cancel. The confirm button, or Enter in
' either password box, first validates the input and then saves it. The first error from either
' step is shown in the label and the dialog stays open. Only a successful save sets the result to
' OK and closes the form.
Imports XPressEntry
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports System.Text.RegularExpressions

Public Class frmResetPassword
    ''' <summary>
    ''' Read once at construction; its strict-password flag selects both the minimum length and
    ''' whether the complexity pattern is applied.
    ''' </summary>
    Private m_Settings As cSettingsVariables
    Private m_sPassword As String = ""
    Private m_API As IXPressEntryAPI
    Private m_iLoginID As Integer

    Public Sub New(ByVal iAPI As IXPressEntryAPI, ByVal iLoginID As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        m_Settings = iAPI.GetSettingsData.GetSettingsVariables
        m_API = iAPI
        m_iLoginID = iLoginID

        ' Any close other than a successful save, such as Escape or the window's close box,
        ' therefore reports Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnConfirmResetPassword_Click(sender As Object, e As EventArgs) Handles btnConfirmResetPassword.Click
        Dim sErr As String = ""

        Me.lblInvalidPassword.Text = ""
        Me.lblInvalidPassword.Visible = False

        ' Both steps write their message into the same sErr by reference, so the label shows
        ' whichever step failed; the save runs only after every check passes.
        If Me.VerifyPassword(sErr) Then
            If Me.UpdatePassword(sErr) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                Me.lblInvalidPassword.Text = sErr
                Me.lblInvalidPassword.Visible = True
            End If
        Else
            Me.lblInvalidPassword.Text = sErr
            Me.lblInvalidPassword.Visible = True
        End If
    End Sub

    Private Sub frmResetPassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtPasswords_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtConfirmPassword.KeyPress, txtNewPassword.KeyPress
        ' Enter submits exactly as the button does; marking the key handled keeps it out of the
        ' text box.
        If e.KeyChar = CChar(vbCr) Then
            btnConfirmResetPassword_Click(sender, e)
            e.Handled = True
        ElseIf AscW(e.KeyChar) = Keys.Escape Then
            Me.txtNewPassword.Focus()
            Me.txtNewPassword.SelectAll()
            Me.Close()
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, so only one message appears:
    ''' empty, length, confirmation match, then complexity when strict.
    ''' </summary>
    Private Function VerifyPassword(ByRef sErr As String) As Boolean
        Dim bValid As Boolean = True
        ' The messages below repeat these minimums, so change them together.
        Dim iMinPwLength As Integer = IIf(m_Settings.BEnforceStrictPassword, 8, 4)
        Dim sPassword = Me.txtNewPassword.Text
        Dim sPasswordConfirmation = Me.txtConfirmPassword.Text


        If String.IsNullOrWhiteSpace(sPassword) Then
            sErr = "Can not set password to empty"
            bValid = False
            SetFocusToTextBox(Me.txtNewPassword)
            Return bValid
        End If

        ' For example, with strict mode off "abc" has length 3, which is below 4 and fails here.
        If Len(sPassword) < iMinPwLength Then
            If m_Settings.BEnforceStrictPassword Then
                sErr = GetLocalizedResource("frmMain_7817_Password_must_be_at_least_8_characters")
            Else
                sErr = GetLocalizedResource("frmMain_7817_Password_must_be_at_least_4_characters")
            End If

            SetFocusToTextBox(Me.txtNewPassword)
            bValid = False
            Return bValid
        End If

        If Not sPassword = sPasswordConfirmation Then
            sErr = "Passwords Don't Match"
            bValid = False
            SetFocusToTextBox(Me.txtNewPassword)
            Return bValid
        End If

        If m_Settings.BEnforceStrictPassword Then
            ' The lookaheads require a lowercase letter, an uppercase letter, a digit and a symbol
            ' or underscore; "Abcdef1!" passes, while "Abcdefg1" has no symbol and fails.
            Dim reg As Regex = New Regex("(?=.*[a-z])(?=.*[A-Z])(?=.*\d)(?=[^\W_]*[\W_])")
            If Not reg.Match(sPassword).Success Then
                sErr = GetLocalizedResource("frmMain_8378_Password_must_contain")
                SetFocusToTextBox(Me.txtNewPassword)
                bValid = False
                Return bValid
            End If
        End If

        Return bValid
    End Function

    Private Function UpdatePassword(ByRef sErr As String) As Boolean
        Dim bValid As Boolean = False
        ' When no record is found, the message left in sErr by this lookup is the one shown.
        Dim objLogin As LoginData = CType(m_API.GetDataObject(modXPEModelDataTypes.ApplicationDataTypes.LoginData, m_iLoginID, sErr), LoginData)

        If objLogin IsNot Nothing Then
            objLogin.update_password = True
            objLogin.new_password = Me.txtNewPassword.Text

            ' The save's result alone decides whether the dialog closes with OK.
            bValid = m_API.UpdateOrCreateDataObject(objLogin, sErr)
        Else
            bValid = False
        End If


        Return bValid

    End Function
End Class
