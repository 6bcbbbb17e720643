Namespace Global.XPressEntryForms

    ''' <summary>Asks for a new badge's number, type, dates and data fields.</summary>
    Public Class frmAddBadge
        Inherits Form

        Public Sub New(settings As cSettingsVariables)
        End Sub

        Public Function AddBadge(ByRef badge As BadgeData, iDefaultBadgeTypeID As Integer, bUseExpiration As Boolean, location As Point, sTitle As String,
                                 dtBadgeTypes As DataTable, dtActivation As Date, dtExpiration As Date) As DialogResult
            Throw New NotImplementedException("issue 3")
        End Function
    End Class

End Namespace
