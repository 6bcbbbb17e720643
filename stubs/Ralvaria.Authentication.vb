' Stand-in for the Ralvaria.Authentication library and its sign-in service: a login's name and
' password are checked against the logins table of the service database.
Imports System.Security.Cryptography
Imports System.Text
Imports XPressEntryAPIServiceInterface

Namespace Ralvaria.Authentication

    Public Class LoginResult
        Public IdToken As String
        Public LoginID As Integer
        Public MustChangePassword As Boolean
    End Class

    Public Module modSignIn
        Public Function HashPassword(sPassword As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(sPassword))).Replace("-", "").ToLowerInvariant()
            End Using
        End Function

        ''' <summary>Signs a login in on the service at sMachineName and fills LoggedInUser; Nothing when refused.</summary>
        Public Function SignIn(sMachineName As String, sName As String, sPassword As String, ByRef sErr As String) As LoginResult
            Try
                If Not XPEDatabase.IsThisMachine(sMachineName) Then
                    sErr = "Could not connect to the service at '" & sMachineName & "'"
                    Return Nothing
                End If
                Dim dt = XPEDatabase.Query("SELECT * FROM logins WHERE name = @p0 AND deleted_at IS NULL", sName)
                If dt.Rows.Count = 0 OrElse CStr(dt.Rows(0)("password_hash")) <> HashPassword(sPassword) Then
                    sErr = "Invalid login name or password"
                    Return Nothing
                End If
                LoggedInUser.m_Login = dt.Rows(0)
                Return New LoginResult With {.IdToken = Guid.NewGuid.ToString, .LoginID = CInt(dt.Rows(0)("id")),
                                             .MustChangePassword = CBool(dt.Rows(0)("must_change_password"))}
            Catch ex As Exception
                sErr = ex.Message
                Return Nothing
            End Try
        End Function
    End Module

    ''' <summary>The signed-in login's row and rights.</summary>
    Public Module LoggedInUser
        Friend m_Login As DataRow

        Private Function Flag(sColumn As String) As Boolean
            Return m_Login IsNot Nothing AndAlso CBool(m_Login(sColumn))
        End Function

        Public Function CanPrintBadges() As Boolean
            Return Flag("can_print_badges")
        End Function
        Public Function GetBDFDisplay() As Boolean
            Return Flag("show_bdf")
        End Function
        Public Function GetAllowUpdateBadge() As Boolean
            Return Flag("allow_update_badge")
        End Function
        Public Function CanEdit() As Boolean
            Return Flag("can_edit")
        End Function
        Public Function CanView() As Boolean
            Return Flag("can_view")
        End Function
        Public Function IsAdmin() As Boolean
            Return Flag("is_admin")
        End Function
        Public Function IsLayoutLocked() As Boolean
            Return Flag("layout_locked")
        End Function
        Public Function GetName() As String
            Return If(m_Login Is Nothing, "", CStr(m_Login("name")))
        End Function
        Public Function LoginID() As Integer
            Return If(m_Login Is Nothing, -1, CInt(m_Login("id")))
        End Function
        Public Sub ClearLogin()
            m_Login = Nothing
        End Sub
        Public Function GetEnabledPages() As String
            Return If(m_Login Is Nothing, "", CStr(m_Login("enabled_pages")))
        End Function
        Public Function GetStartupPage() As Integer
            Return If(m_Login Is Nothing, -1, CInt(m_Login("startup_page")))
        End Function
    End Module

End Namespace
