Imports Ralvaria.Forms
Imports XPressEntryClient

Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Add/Edit Info page: the users the search finds and the selected user's info (names, employee
    ''' number, telephone, badges, UDF values), kept current by the service's changed and deleted rows.
    ''' View User History opens the user's activity; once the info loads, the main window's error closes.
    ''' </summary>
    Public Class frmAddEditInfo
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Event CloseError()
        Public Event ViewUserHistory(userId As Integer)

        Friend WithEvents txtSearch As New TextBox With {.Dock = DockStyle.Top}
        Friend WithEvents lstUsers As New ListBox With {.Dock = DockStyle.Left, .Width = 220, .IntegralHeight = False}
        Friend lvInfo As ListView = cSharedClientHelpers.NewListView("Field", "Value")
        Friend WithEvents btnViewUserHistory As New Button With {.Text = "View User History", .Dock = DockStyle.Bottom, .Enabled = False}
        Private ReadOnly m_Api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface
        Private m_Settings As cSettingsVariables
        Private m_UDFs As List(Of UDFData)

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, iClientReaderID As Integer,
                       sClientReaderName As String, oArg5 As Object, udfs As List(Of UDFData), appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Add/Edit Info"
            m_Api = api
            m_Settings = settings
            m_UDFs = udfs
            Controls.AddRange({lvInfo, btnViewUserHistory, lstUsers, txtSearch})
            ' With a handle from the start, InvokeRequired tells the poll timer's thread apart.
            CreateHandle()
            LoadUsers()
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            OnUIThread(Me, Sub()
                               m_Settings = settings
                               LoadInfo()
                           End Sub)
        End Sub

        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
            OnUIThread(Me, Sub()
                               m_UDFs = lUDFs
                               LoadInfo()
                           End Sub)
        End Sub

        ''' <summary>A deleted user, badge or UDF value changes the list or the info as a changed one does.</summary>
        Public Sub HandleDataDeleted(lst As List(Of BaseData))
            HandleDataChanged(lst)
        End Sub

        Public Sub HandleDataChanged(lst As List(Of BaseData))
            If lst.Any(Function(b) TypeOf b Is UserData OrElse TypeOf b Is BadgeData OrElse TypeOf b Is UsersUDFsData) Then OnUIThread(Me, AddressOf LoadUsers)
        End Sub

        Private Function SelectedUserID() As Integer
            Return If(lstUsers.SelectedItem Is Nothing, -1, CType(lstUsers.SelectedItem, ItemWithID).ID)
        End Function

        ''' <summary>Fills the list with the users the search finds (first, last name or employee number), keeping the selection.</summary>
        Private Sub LoadUsers()
            Dim iID = SelectedUserID(), iTotal As Integer, sErr As String = ""
            Dim lst = m_Api.GetUsers(1000, 0, -1, sErr, CreateSqlWhereLike(New List(Of String) From {"u.first_name", "u.last_name", "u.employee_no"}, txtSearch.Text), iTotal, False)
            If lst Is Nothing Then
                DisplayError(sErr)
                Return
            End If
            lstUsers.Items.Clear()
            For Each u In lst
                lstUsers.Items.Add(New ItemWithID(u.last_name & ", " & u.first_name, u.id))
                If u.id = iID Then lstUsers.SelectedIndex = lstUsers.Items.Count - 1
            Next
            LoadInfo()
        End Sub

        ''' <summary>Shows the selected user's info as the service has it now.</summary>
        Private Sub LoadInfo()
            lvInfo.Items.Clear()
            btnViewUserHistory.Enabled = SelectedUserID() > 0
            If SelectedUserID() < 1 Then Return
            Dim sErr As String = "", obj As BaseData = New UserData With {.id = SelectedUserID()}
            If Not m_Api.GetDataObjectAndDepedencies(ApplicationDataTypes.USER, False, False, obj, sErr) Then
                DisplayError(sErr)
                Return
            End If
            RaiseEvent CloseError()
            Dim u = CType(obj, UserData), deps = obj.lstDependencies.Select(Function(d) d.data).ToList(), names = cSharedClientHelpers.NameCaptions(m_Settings)
            ' Each field's name, then its value.
            Dim lst As New List(Of String) From {names(1), u.first_name, names(0), u.last_name, "Employee No", u.employee_no, "Telephone", u.telephone,
                "Badges", String.Join(", ", deps.OfType(Of BadgeData).Select(Function(b) b.badge_no))}
            For Each udf In m_UDFs
                Dim v = deps.OfType(Of UsersUDFsData).FirstOrDefault(Function(x) x.udf_id = udf.id)
                If v IsNot Nothing Then lst.AddRange({udf.name, v.value})
            Next
            For i = 0 To lst.Count - 1 Step 2
                lvInfo.Items.Add(lst(i)).SubItems.Add(lst(i + 1))
            Next
        End Sub

        Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
            LoadUsers()
        End Sub

        Private Sub lstUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstUsers.SelectedIndexChanged
            LoadInfo()
        End Sub

        Private Sub btnViewUserHistory_Click(sender As Object, e As EventArgs) Handles btnViewUserHistory.Click
            RaiseEvent ViewUserHistory(SelectedUserID())
        End Sub
    End Class

End Namespace
