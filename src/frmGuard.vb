Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Visitor (GUARD) and Issue Badges pages: the user list with the visitor editor, or with
    ''' the enroll editor.
    ''' </summary>
    Public Class frmGuard
        Inherits XPressEntryClient.frmHostUsers

        Public Sub New(gp As GUARD_PAGES, settings As cSettingsVariables, udfs As List(Of UDFData))
            MyBase.New(settings, udfs, If(gp = GUARD_PAGES.GUARD, GUARD_PAGES.ENROLL_VISITOR, GUARD_PAGES.ENROLL_NEW))
            Me.Text = If(gp = GUARD_PAGES.GUARD, "Visitor", "Issue Badges")
        End Sub
    End Class

End Namespace
