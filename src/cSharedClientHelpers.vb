Namespace Global.XPressEntryForms

    ''' <summary>What the pages share: the tile image list of the muster and occupancy lists.</summary>
    Public Class cSharedClientHelpers
        ''' <summary>The shared tile image list (Nothing until set up), bound to the muster and occupancy lists.</summary>
        Public Shared Property TileImageList As ImageList

        Public Shared Sub DisposeSharedClientImageList()
            Throw New NotImplementedException("issue 5")
        End Sub

        Public Shared Sub SetupSharedClientImageList(settings As cSettingsVariables)
            Throw New NotImplementedException("issue 5")
        End Sub
    End Class

End Namespace
