Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Questionnaire page: the answers users gave to the handheld readers' questions, newest first;
    ''' the service's changed and deleted rows and saved settings, which it follows itself, keep it current.
    ''' </summary>
    Public Class frmQuestionnaire
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Friend lvAnswers As ListView = cSharedClientHelpers.NewListView("Time", "", "Reader", "Question", "Answer")
        Private ReadOnly m_Api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Questionnaire"
            m_Api = api
            Controls.Add(lvAnswers)
            ' With a handle from the start, InvokeRequired tells the poll timer's thread apart.
            CreateHandle()
            HandleSettingsSaved(settings)
            AddHandler m_Api.DataObjectsChanged, AddressOf HandleDataChanged
            AddHandler m_Api.DataObjectsDeleted, AddressOf HandleDataChanged
            AddHandler m_Api.OnSettingsSaved, AddressOf HandleSettingsSaved
            LoadAnswers()
        End Sub

        ''' <summary>New, changed or deleted answers among the rows: the list is read again.</summary>
        Private Sub HandleDataChanged(lst As List(Of BaseData))
            If Not lst.Any(Function(b) TypeOf b Is QuestionnaireAnswerData) Then Return
            OnUIThread(Me, AddressOf LoadAnswers)
        End Sub

        ''' <summary>The user column takes the settings' name captions.</summary>
        Private Sub HandleSettingsSaved(settings As cSettingsVariables)
            OnUIThread(Me, Sub()
                               settings.DeserializeHash("")
                               lvAnswers.Columns(1).Text = String.Join(", ", cSharedClientHelpers.NameCaptions(settings))
                           End Sub)
        End Sub

        Private Sub LoadAnswers()
            lvAnswers.Items.Clear()
            For Each a In m_Api.GetRows(Of QuestionnaireAnswerData)("1 = 1")
                lvAnswers.Items.Insert(0, New ListViewItem({a.timestamp?.ToLocalTime().ToString(), a.user_name, a.reader_name, a.question, a.answer}))
            Next
        End Sub

        Private Sub frmQuestionnaire_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            RemoveHandler m_Api.DataObjectsChanged, AddressOf HandleDataChanged
            RemoveHandler m_Api.DataObjectsDeleted, AddressOf HandleDataChanged
            RemoveHandler m_Api.OnSettingsSaved, AddressOf HandleSettingsSaved
        End Sub
    End Class

End Namespace
