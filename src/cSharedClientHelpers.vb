Namespace Global.XPressEntryForms

    ''' <summary>What the pages share: the tile image list of the muster and occupancy lists.</summary>
    Public Class cSharedClientHelpers
        ''' <summary>The users' pictures as tiles of TileImageSize pixels; Nothing until set up.</summary>
        Public Shared SharedClientImageList As ImageList

        Public Shared Sub DisposeSharedClientImageList()
            If SharedClientImageList IsNot Nothing Then SharedClientImageList.Dispose()
            SharedClientImageList = Nothing
        End Sub

        Public Shared Sub SetupSharedClientImageList(settings As cSettingsVariables)
            SharedClientImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(settings.TileImageSize, settings.TileImageSize)}
        End Sub

        ''' <summary>The captions of the last and first name: the settings' NCLastName and NCFirstName unless "".</summary>
        Public Shared Function NameCaptions(settings As cSettingsVariables) As String()
            Return {If(settings?.NCLastName <> "", settings.NCLastName, "Last Name"), If(settings?.NCFirstName <> "", settings.NCFirstName, "First Name")}
        End Function

        ''' <summary>A list in details view, filling its page, with the columns named.</summary>
        Public Shared Function NewListView(ParamArray sColumns As String()) As ListView
            Dim lv As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}
            For Each s In sColumns
                lv.Columns.Add(s, 160)
            Next
            Return lv
        End Function

        ''' <summary>
        ''' Puts the activity at the top of lv (local time, user, reader, description; Tag the activity), unless
        ''' it is there already: read with the list and then raised as new.
        ''' </summary>
        Public Shared Sub AddActivity(lv As ListView, a As ActivityData)
            If lv.Items.Cast(Of ListViewItem).Any(Function(i) CType(i.Tag, ActivityData).id = a.id) Then Return
            lv.Items.Insert(0, New ListViewItem({a.timestamp?.ToLocalTime().ToString(), a.user_name, a.reader_name, a.description}) With {.Tag = a})
        End Sub
    End Class

End Namespace
