Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Muster page: the zones with their occupant counts on the left, and who is in the zone
    ''' selected there (in any zone when none is), last seen first; follows activity and zone changes.
    ''' </summary>
    Public Class frmMuster
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Private ReadOnly m_Occupants As cOccupants
        Friend ReadOnly lvZones As ListView = cSharedClientHelpers.NewListView("Zone", "Occupants")
        Friend ReadOnly lvMuster As ListView = cSharedClientHelpers.NewListView("Name", "Zone", "Entered", "Last Seen")

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, iClientReaderID As Integer,
                       sClientReaderName As String, oArg5 As Object, udfs As List(Of UDFData), appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Muster"
            m_Occupants = New cOccupants(api)
            lvZones.Dock = DockStyle.Left
            lvZones.Width = 304
            lvZones.MultiSelect = False
            AddHandler lvZones.SelectedIndexChanged, Sub() FillFilteredMuster()
            Controls.Add(lvMuster)
            Controls.Add(lvZones)
            lvMuster.LargeImageList = cSharedClientHelpers.SharedClientImageList
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            m_Occupants.Reload()
            UpdateZoneOccupancies()
            FillFilteredMuster()
        End Sub

        Public Sub UnbindImageList()
            OnUIThread(Me, Sub() lvMuster.LargeImageList = Nothing)
        End Sub

        ''' <summary>Binds the shared tile image list, made anew when its size setting changed.</summary>
        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            OnUIThread(Me, Sub() lvMuster.LargeImageList = cSharedClientHelpers.SharedClientImageList)
        End Sub

        ''' <summary>The muster list shows no custom fields, so nothing changes.</summary>
        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
        End Sub

        ''' <summary>Lists who is in the zone selected on the left, or in any zone.</summary>
        Public Sub FillFilteredMuster()
            OnUIThread(Me, Sub() m_Occupants.Fill(lvMuster, If(lvZones.SelectedItems.Count = 0, 0, CInt(lvZones.SelectedItems(0).Name)), True))
        End Sub

        ''' <summary>Counts the occupants of each zone, and of all of them in the first row.</summary>
        Public Sub UpdateZoneOccupancies()
            OnUIThread(Me, Sub()
                               For Each z In {New KeyValuePair(Of Integer, String)(0, "All zones")}.Concat(m_Occupants.Zones)
                                   Dim item = lvZones.Items(CStr(z.Key))
                                   If item Is Nothing Then
                                       item = lvZones.Items.Add(CStr(z.Key), z.Value, "")
                                       item.SubItems.Add("")
                                   End If
                                   item.SubItems(1).Text = CStr(m_Occupants.Count(z.Key))
                               Next
                           End Sub)
        End Sub

        Public Sub HandleServerActivity(lst As List(Of ActivityData))
            OnUIThread(Me, Sub()
                               m_Occupants.ApplyActivity(lst)
                               UpdateZoneOccupancies()
                               FillFilteredMuster()
                           End Sub)
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            OnUIThread(Me, Sub()
                               m_Occupants.ApplyZoneChanges(lst)
                               UpdateZoneOccupancies()
                               FillFilteredMuster()
                           End Sub)
        End Sub
    End Class

End Namespace
