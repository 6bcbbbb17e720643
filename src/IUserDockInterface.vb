''' <summary>
''' An editor page that frmHostUsers hosts beside its user list.
''' </summary>
Public Interface IUserDockInterface
    Event UserAdded(iUserId As Integer)
    Event UserUpdated(iUserId As Integer, sUserName As String)
    Event UserDeleted(iUserId As Integer)
    Event ReloadUserList()
    Event RecordIsDirty(bDirty As Boolean)
    Sub LoadUserRecord(iUser As Integer)
    Function DockIntoHostForm(parent As Control, ByRef sErr As String) As Boolean
    Sub SettingsChanged(settings As cSettingsVariables)
    Sub UDFsChanged(lUDFs As List(Of UDFData))
End Interface
