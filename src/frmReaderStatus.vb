Imports XPressEntryClient

Namespace Global.XPressEntryForms

    ''' <summary>
    ''' The ReaderStatus page: the readers with their stream, door, status and location, and the
    ''' doors with their state below; follows the service's reader events and changed readers and doors.
    ''' </summary>
    Public Class frmReaderStatus
        Inherits WeifenLuo.WinFormsUI.Docking.DockContent

        Public WithEvents SwitchViewToolStripMenuItem As New ToolStripMenuItem("Switch View")
        Public WithEvents StatusStrip1 As New StatusStrip
        Friend ReadOnly lvReaders As ListView = cSharedClientHelpers.NewListView("Reader", "Type", "Stream", "Door", "Status", "Location")
        Friend ReadOnly lvDoors As ListView = cSharedClientHelpers.NewListView("Door", "State")

        Public Sub New(api As XPressEntryAPIServiceInterface.cXPressEntryAPIServiceInterface, settings As cSettingsVariables)
            Me.Text = "Reader Status"
            Dim mnu As New MenuStrip
            mnu.Items.Add(SwitchViewToolStripMenuItem)
            lvDoors.Dock = DockStyle.Bottom
            lvDoors.Height = 180
            Controls.Add(lvReaders)
            Controls.Add(lvDoors)
            Me.Controls.Add(StatusStrip1)
            Me.Controls.Add(mnu)
        End Sub

        ''' <summary>Lists the readers and doors from the service; an error shows in the main window.</summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Dim sErr As String = ""
            Dim doors = XPE_GetAllDoors(sErr)
            Dim readers = XPE_GetAllHandhelds(sErr)
            If doors Is Nothing OrElse readers Is Nothing Then
                DisplayError("Could not read the readers and doors: " & sErr)
                Return
            End If
            doors.ForEach(AddressOf DoorChanged)
            readers.ForEach(AddressOf ReaderChanged)
        End Sub

        Public Sub ReaderStreamConnected(rData As ReaderData)
            rData.connected = True
            ReaderChanged(rData)
        End Sub

        Public Sub ReaderStreamDisconnected(rData As ReaderData)
            rData.connected = False
            ReaderChanged(rData)
        End Sub

        ''' <summary>Shows the reader in place of its row, or adds it; a deleted one, or one not a handheld, is removed.</summary>
        Public Sub ReaderChanged(r As ReaderData)
            OnUIThread(Me, Sub()
                               Dim door = lvDoors.Items(CStr(r.door_id))
                               SetRow(lvReaders, CStr(r.id), If(r.deleted_at.HasValue OrElse r.reader_type <> "handheld", Nothing,
                                      New ListViewItem({r.name, r.reader_type, If(r.connected, "Connected", "Disconnected"), If(door Is Nothing, "", door.Text), r.status, r.location}) With {
                                          .Tag = New ItemWithIDAndReaderDataRow(r.name, r.id, r)}))
                           End Sub)
        End Sub

        ''' <summary>Changes the reader of the page's row with the id, and shows it again.</summary>
        Private Sub ChangeReader(iReaderID As Integer, change As Action(Of ReaderData))
            OnUIThread(Me, Sub()
                               Dim item = lvReaders.Items(CStr(iReaderID))
                               If item Is Nothing Then Return
                               Dim r = CType(item.Tag, ItemWithIDAndReaderDataRow).rdrData
                               change(r)
                               ReaderChanged(r)
                           End Sub)
        End Sub

        Public Sub ReaderStatusChanged(lst As List(Of ReaderStatusData))
            For Each s In lst
                ChangeReader(s.reader_id, Sub(r) r.status = s.status)
            Next
        End Sub

        Public Sub ReaderLocationUpdated(readerLocationdata As ReaderLocationData)
            ChangeReader(readerLocationdata.reader_id, Sub(r) r.location = readerLocationdata.location)
        End Sub

        ''' <summary>Shows the door in place of its row (and in its readers' rows), or adds it; a deleted one is removed.</summary>
        Public Sub DoorChanged(d As DoorData)
            OnUIThread(Me, Sub()
                               SetRow(lvDoors, CStr(d.id), If(d.deleted_at.HasValue, Nothing, New ListViewItem({d.name, d.status}) With {.Tag = d}))
                               For Each item In lvReaders.Items.Cast(Of ListViewItem).ToList()
                                   Dim r = CType(item.Tag, ItemWithIDAndReaderDataRow).rdrData
                                   If r.door_id = d.id Then ReaderChanged(r)
                               Next
                           End Sub)
        End Sub
    End Class

End Namespace
