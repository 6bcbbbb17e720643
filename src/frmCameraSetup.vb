Namespace Global.XPressEntryForms

    ''' <summary>Chooses the camera and its capability into CameraToUse and CameraSettingsToUse.</summary>
    Public Class frmCameraSetup
        Inherits Form

        Public Sub New(settings As System.Configuration.ApplicationSettingsBase)
            Throw New NotImplementedException("issue 3")
        End Sub
    End Class

End Namespace
