Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The Occupancy page: who is in the zone chosen above (in any zone for "All zones"), newest
    ''' zone entry first; follows activity, zone changes and changed or deleted users and zones.
    ''' Print Report raises GenerateLocalReport with the list as text.
    ''' </summary>
    Public Class frmOccupancy
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public Event GenerateLocalReport(smsg As String)

        Private ReadOnly m_Occupants As cOccupants
        Friend ReadOnly cboZone As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 220}
        Friend ReadOnly lblCount As New Label With {.AutoSize = True, .Padding = New Padding(6)}
        Friend WithEvents btnReport As New Button With {.Text = "Print Report", .AutoSize = True}
        Friend ReadOnly lvOccupants As ListView = cSharedClientHelpers.NewListView("Name", "Zone", "Entered", "Last Seen")

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables, udfs As List(Of UDFData),
                       appSettings As System.Configuration.ApplicationSettingsBase)
            Me.Text = "Occupancy"
            m_Occupants = New cOccupants(api)
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            pnl.Controls.AddRange({cboZone, btnReport, lblCount})
            Controls.Add(lvOccupants)
            Controls.Add(pnl)
            lvOccupants.LargeImageList = cSharedClientHelpers.SharedClientImageList
            AddHandler cboZone.SelectionChangeCommitted, Sub() UpdateDisplay(False)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            UpdateDisplay(True)
        End Sub

        Public Sub UnbindImageList()
            OnUIThread(Me, Sub() lvOccupants.LargeImageList = Nothing)
        End Sub

        ''' <summary>Binds the shared tile image list, made anew when its size setting changed.</summary>
        Public Sub HandleSettingsChanged(settings As cSettingsVariables)
            OnUIThread(Me, Sub() lvOccupants.LargeImageList = cSharedClientHelpers.SharedClientImageList)
        End Sub

        ''' <summary>The occupancy list shows no custom fields, so nothing changes.</summary>
        Public Sub HandleUDFsChanged(lUDFs As List(Of UDFData))
        End Sub

        ''' <summary>Lists the chosen zone's occupants; bForce reads the zones and occupants again first.</summary>
        Public Sub UpdateDisplay(bForce As Boolean)
            OnUIThread(Me, Sub()
                               If bForce Then
                                   m_Occupants.Reload()
                                   FillZones()
                               End If
                               Dim zone = TryCast(cboZone.SelectedItem, Ralvaria.Forms.ItemWithID)
                               m_Occupants.Fill(lvOccupants, If(zone Is Nothing, 0, zone.ID), False)
                               lblCount.Text = lvOccupants.Items.Count & " occupant(s)"
                           End Sub)
        End Sub

        ''' <summary>Lists "All zones" and the zones in the chooser, keeping the chosen one.</summary>
        Private Sub FillZones()
            Dim iID = If(cboZone.SelectedItem Is Nothing, 0, CType(cboZone.SelectedItem, Ralvaria.Forms.ItemWithID).ID)
            Dim items = {New Ralvaria.Forms.ItemWithID("All zones", 0)}.Concat(m_Occupants.Zones.Select(Function(z) New Ralvaria.Forms.ItemWithID(z.Value, z.Key))).ToArray()
            cboZone.Items.Clear()
            cboZone.Items.AddRange(items)
            cboZone.SelectedItem = If(items.FirstOrDefault(Function(i) i.ID = iID), items(0))
        End Sub

        Public Sub DataObjectsDeletedHandler(lst As List(Of BaseData))
            ApplyData(lst, True)
        End Sub

        Public Sub DataObjectsChangedHandler(lst As List(Of BaseData))
            ApplyData(lst, False)
        End Sub

        Private Sub ApplyData(lst As List(Of BaseData), bDeleted As Boolean)
            OnUIThread(Me, Sub()
                               m_Occupants.ApplyData(lst, bDeleted)
                               If lst.OfType(Of ZoneData).Any() Then FillZones()
                               UpdateDisplay(False)
                           End Sub)
        End Sub

        Public Sub HandleBadgeActivity(lst As List(Of ActivityData))
            OnUIThread(Me, Sub()
                               m_Occupants.ApplyActivity(lst)
                               UpdateDisplay(False)
                           End Sub)
        End Sub

        Public Sub UserZoneChangedHandler(lst As List(Of UserLastZoneData))
            OnUIThread(Me, Sub()
                               m_Occupants.ApplyZoneChanges(lst)
                               UpdateDisplay(False)
                           End Sub)
        End Sub

        ''' <summary>The report: a title, the zone and its count, then one line an occupant as listed.</summary>
        Private Sub btnReport_Click(sender As Object, e As EventArgs) Handles btnReport.Click
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("Occupancy Report").AppendLine(Now.ToString("g")).AppendLine(cboZone.Text & ": " & lblCount.Text).AppendLine()
            For Each item As ListViewItem In lvOccupants.Items
                sb.AppendLine(String.Join(" ", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text.PadRight(18))).TrimEnd())
            Next
            RaiseEvent GenerateLocalReport(sb.ToString())
        End Sub
    End Class

End Namespace
