Imports XPressEntryClient

Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Activity page: the activity of the recent time chosen, newest first, with what arrives from
    ''' the service; View User History narrows it to one user's until All Users.
    ''' </summary>
    Public Class frmActivity
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Friend WithEvents cboRecent As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Friend WithEvents btnAllUsers As New Button With {.Text = "All Users", .AutoSize = True, .Visible = False}
        Friend lvActivity As ListView = cSharedClientHelpers.NewListView("Time", "", "Reader", "Description")
        ''' <summary>The user whose activity the page shows; -1: everyone's.</summary>
        Private m_iUserID As Integer = -1

        Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))
            Me.Text = "Activity"
            For i = RECENT_FILTER_TIME.FIVEMINS To RECENT_FILTER_TIME.SEVENDAYS
                cboRecent.Items.Add(GetNameFromCboFilterIndex(i))
            Next
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            pnl.Controls.AddRange({cboRecent, btnAllUsers})
            Controls.AddRange({lvActivity, pnl})
            ' With a handle from the start, InvokeRequired tells the poll timer's thread apart.
            CreateHandle()
            HandleSettingsChanged(settings)
            cboRecent.SelectedIndex = RECENT_FILTER_TIME.ONEDAY
        End Sub

        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            OnUIThread(Me, Sub() lvActivity.Columns(1).Text = String.Join(", ", cSharedClientHelpers.NameCaptions(settings)))
        End Sub

        ''' <summary>The activity rows show no UDF values, so new UDF definitions change nothing here.</summary>
        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
        End Sub

        ''' <summary>Adds the activity that passes the page's filters to the top of the list.</summary>
        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            OnUIThread(Me, Sub()
                               Dim dFrom = ConvertCboFilterIndexToDate(cboRecent.SelectedIndex)
                               For Each a In lst.Where(Function(x) (m_iUserID < 1 OrElse x.user_id = m_iUserID) AndAlso x.timestamp.GetValueOrDefault().ToLocalTime() >= dFrom)
                                   cSharedClientHelpers.AddActivity(lvActivity, a)
                               Next
                           End Sub)
        End Sub

        ''' <summary>Shows only userId's activity; -1 shows everyone's again.</summary>
        Public Sub FilterByUser(userId As Integer)
            m_iUserID = userId
            btnAllUsers.Visible = userId > 0
            LoadActivity()
        End Sub

        Private Sub LoadActivity()
            lvActivity.Items.Clear()
            HandleServerActivity(g_cXPEAPIService.GetRows(Of ActivityData)("x.timestamp >= @p0", ConvertCboFilterIndexToDate(cboRecent.SelectedIndex).ToUniversalTime()))
        End Sub

        Private Sub cboRecent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRecent.SelectedIndexChanged
            LoadActivity()
        End Sub

        Private Sub btnAllUsers_Click(sender As Object, e As EventArgs) Handles btnAllUsers.Click
            FilterByUser(-1)
        End Sub
    End Class

End Namespace
