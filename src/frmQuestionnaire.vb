Namespace Global.XPressEntryForms

    ''' <summary>The Questionnaire page.</summary>
    Public Class frmQuestionnaire
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Questionnaire"
        End Sub
    End Class

End Namespace
