Imports AForge.Video.DirectShow

Namespace Global.XPressEntryForms

    ''' <summary>Chooses the camera and its capability into the settings CameraToUse and CameraSettingsToUse.</summary>
    Public Class frmCameraSetup
        Inherits Form

        Friend cboCamera As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(100, 10, 280, 24)}
        Friend cboCapability As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(100, 40, 280, 24)}
        Friend btnOK As New Button With {.Text = "OK", .Bounds = New Rectangle(220, 75, 75, 25)}
        Private m_Settings As System.Configuration.ApplicationSettingsBase
        ''' <summary>
        ''' The devices are listed once, when the dialog is built. A combo index is an index into
        ''' this collection, which OK uses to read the moniker.
        ''' </summary>
        Private m_Devices As New FilterInfoCollection(FilterCategory.VideoInputDevice)

        ''' <summary>The devices are listed with the stored one chosen, and its capabilities with the stored index.</summary>
        Public Sub New(settings As System.Configuration.ApplicationSettingsBase)
            m_Settings = settings
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(305, 75, 75, 25)}
            Controls.AddRange({New Label With {.Text = "Camera", .Bounds = New Rectangle(10, 13, 85, 20)}, cboCamera,
                               New Label With {.Text = "Resolution", .Bounds = New Rectangle(10, 43, 85, 20)}, cboCapability, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(390, 110)
            Text = "Set Up Camera"
            ' The handler is attached before the device loop. Choosing the stored camera there
            ' fills the capability list before its stored index is checked.
            AddHandler cboCamera.SelectedIndexChanged, AddressOf cboCamera_SelectedIndexChanged
            AddHandler btnOK.Click, AddressOf btnOK_Click
            For Each dev In m_Devices
                cboCamera.Items.Add(dev.Name)
                If dev.MonikerString = CStr(settings("CameraToUse")) Then cboCamera.SelectedIndex = cboCamera.Items.Count - 1
            Next
            ' The stored capability index is applied only if it lies inside the chosen camera's
            ' list. For example, a stored 3 with two capabilities keeps the first one, which the
            ' camera handler selected.
            If CInt(settings("CameraSettingsToUse")) >= 0 AndAlso cboCapability.Items.Count > CInt(settings("CameraSettingsToUse")) Then cboCapability.SelectedIndex = CInt(settings("CameraSettingsToUse"))
        End Sub

        Private Sub cboCamera_SelectedIndexChanged(sender As Object, e As EventArgs)
            cboCapability.Items.Clear()
            ' A capture device is created from the moniker just to read its capabilities. The
            ' items are those capability objects.
            cboCapability.Items.AddRange(New VideoCaptureDevice(m_Devices(cboCamera.SelectedIndex).MonikerString).VideoCapabilities)
            If cboCapability.Items.Count > 0 Then cboCapability.SelectedIndex = 0
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs)
            If cboCamera.SelectedIndex < 0 Then
                MsgBox("No camera chosen")
                Return
            End If
            ' The moniker string is stored, not the display name. The constructor matches against
            ' it to pick the same device again.
            m_Settings("CameraToUse") = m_Devices(cboCamera.SelectedIndex).MonikerString
            ' If the chosen camera has no capabilities, the index stored is -1. The constructor
            ' then applies no capability.
            m_Settings("CameraSettingsToUse") = cboCapability.SelectedIndex
            m_Settings.Save()
            ' OK carries no DialogResult of its own. The dialog closes only here, after saving, so
            ' with no camera chosen it stays open.
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
