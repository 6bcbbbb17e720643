' Implements the actions of a user enrollment editor that docks into a host panel. On load it
' fills its zone, profile, company, badge type and access group controls from the global API
' service. It then handles add, save, cancel and delete for one user record, and provides photo
' capture, file, crop and clipboard tools. A shared m_bLoadingRecord flag is set around
' programmatic changes to the fields so that change handlers do not mark the record dirty, while
' user edits call RecordIsDirty. The host drives the form through LoadUserRecord, SettingsChanged
' and UDFsChanged, and learns the outcome through the UserAdded, UserUpdated, UserDeleted and
' RecordDirty events.
Imports Ralvaria.Authentication
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports System.ComponentModel
Imports Ralvaria.Forms
Imports Ralvaria.Alarms
Imports System.Drawing.Printing
Imports XPressEntryForms
Imports XPressEntry

Partial Public Class frmEnroll
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent
    Implements IUserDockInterface

    ''' <summary>
    ''' Id of the user to load; stays -1 until LoadUserRecord assigns it.
    ''' </summary>
    Dim m_ID As Integer = -1
    Dim m_lstUserUDFs As New List(Of UsersUDFsData)
    Dim m_bReloadUDfs As Boolean = False 'Set if the UDFs are changed

    Dim m_lstBadges As List(Of BaseData) = New List(Of BaseData)
    Dim m_lstBadgeTypes As List(Of BaseData) = New List(Of BaseData)
    Dim m_lstUserDependencies As List(Of BaseData) = New List(Of BaseData)
    ''' <summary>
    ''' Id of the profile flagged is_default during load; stays -1 when no profile is flagged or the
    ''' list is empty, and the last flagged profile wins if several are.
    ''' </summary>
    Dim iDefaultUserProfileId As Integer = -1
    Dim lstRemovedDependencies As List(Of BaseData) = New List(Of BaseData)
    ''' <summary>
    ''' Set when the photo is cropped, snapped or loaded from a file; cleared when the camera is
    ''' restarted with Again.
    ''' </summary>
    Dim m_bImageChanged As Boolean = False
    Dim m_bAccessGroupChanged As Boolean = False

    Dim m_liBadgesToRemove As List(Of Integer) = New List(Of Integer)
    Dim m_lBadgeDataToEdit As List(Of BadgeData) = New List(Of BadgeData)
    ''' <summary>
    ''' Permission read once on load; it decides whether the add and remove badge buttons are
    ''' enabled.
    ''' </summary>
    Dim m_bAllowUpdateBadge As Boolean = False
    Dim m_bLoadingRecord As Boolean = False 'Set to true when we are updating the form ourselves and shouldn't signal a dirty record.
    Dim m_bRecordDirty As Boolean = False 'Set to true when the record is dirty.

    ''' <summary>
    ''' Badge printer helper built from the global API service and the stored printer settings;
    ''' declared WithEvents so PrinterSettingsChanged can persist the settings it reports.
    ''' </summary>
    Private WithEvents bp As cBadgePrinting = New cBadgePrinting(g_cXPEAPIService, My.Settings.SerializedPrinterSettings)


    ''' <summary>
    ''' Starts as SELECTING; btnSave_Click reads it to tell an add from an update.
    ''' </summary>
    Private m_uiModeCurrent As UI_MODES = UI_MODES.SELECTING

    Dim eh As AForge.Video.NewFrameEventHandler = New AForge.Video.NewFrameEventHandler(AddressOf VideoSource_NewFrame)

    ''' <summary>
    ''' The reported settings are saved at once so they are kept for the next session.
    ''' </summary>
    Private Sub PrinterSettingsChanged(SerializedPrinterSetting As String) Handles bp.PrinterSettingsChanged
        My.Settings.SerializedPrinterSettings = SerializedPrinterSetting
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' LoadSelectedUserRecord takes no argument, so the id reaches it through m_ID and must be
    ''' stored first.
    ''' </summary>
    Public Sub LoadUserRecord(iUser As Integer) Implements IUserDockInterface.LoadUserRecord
        m_ID = iUser
        LoadSelectedUserRecord()
    End Sub

    ''' <summary>
    ''' Returns True once the form is a borderless child filling parent; on an exception it returns
    ''' False with the message in sErr, which is otherwise left as passed in.
    ''' </summary>
    Public Function DockIntoHostForm(parent As Control, ByRef sErr As String) As Boolean Implements IUserDockInterface.DockIntoHostForm
        Dim bRet As Boolean = False
        Try
            ' A WinForms form must stop being top-level before it can be given a Parent control.
            Me.TopLevel = False
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Parent = parent
            Me.Visible = True
            Me.Dock = System.Windows.Forms.DockStyle.Fill
            ' A DockPanel parent keeps its own empty document area in front of the editor otherwise.
            Me.BringToFront()
            bRet = True
        Catch ex As Exception
            sErr = ex.Message
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Only the reference is replaced and nothing on screen is refreshed, so new values apply where
    ''' m_Settings is next read, for example on the next Add.
    ''' </summary>
    Public Sub SettingsChanged(settings As cSettingsVariables) Implements IUserDockInterface.SettingsChanged
        m_Settings = settings
    End Sub

    ''' <summary>
    ''' The new definitions are stored and the reload flag is set rather than rebuilding the UDF
    ''' controls here.
    ''' </summary>
    Public Sub UDFsChanged(lUDFs As List(Of UDFData)) Implements IUserDockInterface.UDFsChanged
        m_lstUDFs = lUDFs
        m_bReloadUDfs = True
    End Sub


    ''' <summary>
    ''' Load dereferences m_Settings for the name captions, so settings must not be Nothing when the
    ''' form is shown.
    ''' </summary>
    Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Settings = settings
        m_lstUDFs = udfs

    End Sub


#Region "load and initialization"
    Private Sub frmEnroll_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sErr As String = ""

        'Initialize the DBFields prior to being able to set data in some fields.
        m_bLoadingRecord = True

        ' A failed printer check is only reported; the rest of the form still loads.
        If Not bp.CheckDbAndDrawingViewer(sErr) Then
            MsgBox(sErr)
        End If

        UpdateUIForMode(UI_MODES.SELECTING)

        ' Keeps picEmp's starting bounds; the crop and file paths pass this rectangle to
        ' setImageIntoPicRect so each new image is placed in the same area.
        m_picEmpRect = New Rectangle(picEmp.Left, picEmp.Top, picEmp.Width, picEmp.Height)

        Dim lst As List(Of BaseData) = Nothing

        clbZones.Items.Clear()
        cboUserProfiles.Items.Clear()
        cboCompany.Items.Clear()

        'Get zones for the zones section.
        sErr = ""
        Try
            ' An exception or a failed call is shown once the lists are read. Lists not yet fetched
            ' keep their initial values: Nothing for profiles, companies and access groups, and an
            ' empty list for badge types. That is why each list is null-checked before use.
            lst = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.SUBSET_READER_AND_DOOR,
                                                       " deleted_at IS NULL ",
                                                     -1, -1, "name asc", sErr, "")
            m_lstBadgeTypes = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.BADGE_TYPE,
                                                       " deleted_at IS NULL ",
                                                     -1, -1, "name asc", sErr, "")
            m_lstUserProfiles = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.USER_PROFILES,
                                                   " deleted_at IS NULL ",
                                                 -1, -1, "name asc", sErr, "")
            m_lstCompanies = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.COMPANY,
                                                   " deleted_at IS NULL ",
                                                 -1, -1, "name asc", sErr, "")
            m_lstAccessGroups = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.ACCESS_LEVEL,
                                                   " deleted_at IS NULL ",
                                                 -1, -1, "name asc", sErr, "")

        Catch ex As Exception
            sErr = ex.Message
        End Try
        If sErr <> "" Then MsgBox(sErr)
        If lst IsNot Nothing Then
            ' For Each casts every item to ZoneData, so an object of another type in the list
            ' raises an InvalidCastException.
            For Each ds As ZoneData In lst
                clbZones.Items.Add(ds)
            Next
        End If

        'Get profiles for the profile dropdown
        If m_lstUserProfiles IsNot Nothing Then
            If m_lstUserProfiles.Count > 0 Then
                For Each profile As UserProfileData In m_lstUserProfiles
                    cboUserProfiles.Items.Add(profile)
                    If profile.is_default Then
                        iDefaultUserProfileId = profile.id
                    End If
                Next
                ' A blank entry with id -1 follows the real profiles so that no profile can be
                ' chosen; it is added only when at least one profile exists.
                Dim Profiledata As New UserProfileData
                Profiledata.id = -1
                Profiledata.name = ""
                cboUserProfiles.Items.Add(Profiledata)
            End If


        End If
        'Get companies for the dropdown
        If m_lstCompanies IsNot Nothing Then
            If m_lstCompanies.Count > 0 Then
                For Each company As CompanyData In m_lstCompanies
                    cboCompany.Items.Add(company)

                Next
            End If
        End If

        If m_lstBadgeTypes IsNot Nothing Then
            If m_lstBadgeTypes.Count > 0 Then
                For Each badgetype As BadgeTypeData In m_lstBadgeTypes
                    cboBadgeType.Items.Add(badgetype)
                Next
            End If
        End If

        If m_lstAccessGroups IsNot Nothing Then
            If m_lstAccessGroups.Count > 0 Then
                For Each access As GroupData In m_lstAccessGroups
                    cboAccessGroup.Items.Add(access)
                Next
            End If
        End If


        btnPrintBadge.Visible = LoggedInUser.CanPrintBadges()

        LoggedInUser.GetBDFDisplay()

        ' The first and last name captions are replaced only when the settings give non-empty
        ' text.
        If m_Settings.NCFirstName <> "" Then
            lblEnrollFirstName.Text = m_Settings.NCFirstName
        End If

        If m_Settings.NCLastName <> "" Then
            lblEnrollLastName.Text = m_Settings.NCLastName
        End If

        m_bAllowUpdateBadge = LoggedInUser.GetAllowUpdateBadge()

        ' Add and remove badge buttons follow the permission read above, in both directions.
        If m_bAllowUpdateBadge = True Then
            btnAddUserBadge.Enabled = True
            btnRemoveUserBadge.Enabled = True
        Else
            btnAddUserBadge.Enabled = False
            btnRemoveUserBadge.Enabled = False
        End If

        AddUDFControlsToFlowLayoutPanel()
        ' Cleared only after the UDF controls exist, so events raised while building them do not
        ' mark the record dirty.
        m_bLoadingRecord = False
    End Sub


    'Set the interface back into ADD mode.
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' Clearing and preselecting defaults run with the flag set; RecordIsDirty is then called
        ' explicitly because a new record is unsaved from the start.
        m_bLoadingRecord = True
        ClearFields()

        UpdateUIForMode(UI_MODES.ADDING)

        ' Without settings, the badge number and badge type are left blank.
        If m_Settings Is Nothing = False Then
            'Set auto generate fields.
            If m_Settings.AutoGenerateDecimal Or m_Settings.AutoIncrementBadge Or m_Settings.AutoGenerateHex Then
                ' Any one of the three auto-number settings asks the service for the next badge
                ' number.
                txtBadgeNumber.Text = g_cXPEAPIService.GetNextBadge()
            End If
            ' Only ids above zero are applied, so zero or a negative value means no default type.
            If m_Settings.IDefaultBadgeType > 0 Then
                SetComboBaseDataEntry(cboBadgeType, m_Settings.IDefaultBadgeType)
            End If
        End If

        ' Profile, company and access group last used for an add are preselected when a positive
        ' id is stored.
        If My.Settings.LastUserProfileAdded > 0 Then
            SetComboBaseDataEntry(cboUserProfiles, My.Settings.LastUserProfileAdded)
        End If
        If My.Settings.LastCompanyAdded > 0 Then
            SetComboBaseDataEntry(cboCompany, My.Settings.LastCompanyAdded)
        End If
        If My.Settings.LastAccessGroupAdded > 0 Then
            SetComboBaseDataEntry(cboAccessGroup, My.Settings.LastAccessGroupAdded)
        End If
        ' The profile is chosen while loading, which its SelectedIndexChanged ignores, so its UDF
        ' fields are shown here.
        ShowOrHideUDFControlsByUserProfile(ItemWithID.GetComboIDValue(cboUserProfiles, Nothing))

        m_bLoadingRecord = False
        RecordIsDirty()
    End Sub

#End Region

#Region "Whole user actions"
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim sErr As String = ""
        Dim lBadgesWithSameUserIdToDelete As List(Of BaseData) = Nothing
        Dim lComplexBadgesWithSameUserIDToDelete As List(Of BaseData) = Nothing


        'Note: Complex Badges are just badge_ids with multiple badge_numbers and badge_types
        lBadgesWithSameUserIdToDelete = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.SINGLE_BADGE,
                                                   "user_id = '" & m_SelectedUserData.id & "' AND deleted_at IS NULL",
                                                   -1, -1, "", sErr, "")

        lComplexBadgesWithSameUserIDToDelete = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.COMPLEX_BADGE,
                                                                               "user_id = '" & m_SelectedUserData.id & "' AND deleted_at IS NULL",
                                                                               1, -1, "", sErr, "")

        ' The warning text depends on whether either query found badges; a Nothing result counts
        ' as none.
        If (Not lBadgesWithSameUserIdToDelete Is Nothing AndAlso lBadgesWithSameUserIdToDelete.Count > 0) OrElse
            (Not lComplexBadgesWithSameUserIDToDelete Is Nothing AndAlso lComplexBadgesWithSameUserIDToDelete.Count > 0) Then

            sErr = GetLocalizedResource("frmMain_8100_This_Record_has_dependent_records__Are_you_sure_you_want_to_delete_it")
        Else
            sErr = "Are you sure you would like to delete this user?"
        End If
        If MsgBox(sErr, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            sErr = ""
            ' Each badge is deleted separately; the loop continues after a failure, and sErr keeps
            ' the last failure message.
            If Not lBadgesWithSameUserIdToDelete Is Nothing AndAlso lBadgesWithSameUserIdToDelete.Count > 0 Then
                'All the single badge records need to be deleted
                For Each dataBadge As BadgeData In lBadgesWithSameUserIdToDelete
                    Dim sErr2 As String = ""
                    If Not DeleteBadge(dataBadge.id, sErr2) Then sErr = sErr2

                Next
            End If

            ' A user whose badges or record the service did not delete stays as it is.
            If sErr <> "" OrElse Not DeleteUser(sErr) Then
                MsgBox("Failed to delete user: " & sErr)
                Exit Sub
            End If
            ' The fields are cleared before the deletion is reported, because the host then loads
            ' the user it selects. ClearFields runs with the loading flag set so clearing is not
            ' seen as an edit.
            Dim iDeletedID As Integer = m_SelectedUserData.id
            m_bLoadingRecord = True
            ClearFields()
            m_bLoadingRecord = False
            RaiseEvent UserDeleted(iDeletedID)
        End If
    End Sub

    'Save the record.  Enact the changes to the database.
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' On a False result the form is left as it is, still in its current mode.
        If SaveUser() Then
            ' An add clears the fields and is then reported, so the host loads the new user it
            ' selects. An update is reported with the display name as "last_name, first_name";
            ' the host keeps that user selected, so it is loaded again here.
            If m_uiModeCurrent = UI_MODES.ADDING Then
                ' Read before ClearFields, as in the delete path, so the event still has the new
                ' id.
                Dim iAddedID As Integer = m_SelectedUserData.id
                m_bLoadingRecord = True
                ClearFields()
                ' Returning to SELECTING means the next save is not treated as another add.
                UpdateUIForMode(UI_MODES.SELECTING)
                m_bLoadingRecord = False
                RaiseEvent UserAdded(iAddedID)
            Else
                RaiseEvent UserUpdated(m_SelectedUserData.id, m_SelectedUserData.last_name & ", " & m_SelectedUserData.first_name)
                LoadUserRecord(m_SelectedUserData.id)
            End If
        End If
    End Sub

    'Cancel the current record and pull it from the database fresh.
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Fields are cleared and the user in m_ID is read again with the flag set, so the reload
        ' is not seen as an edit; RecordDirty(False) is raised directly because nothing else
        ' reports a clean record.
        m_bLoadingRecord = True
        ClearFields()
        LoadSelectedUserRecord()
        m_bLoadingRecord = False
        RaiseEvent RecordDirty(False)
    End Sub

    Private Sub CaptureSubItemsNewImageToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Tag is read late-bound from the Object sender; the choice is saved before
        ' CaptureImageSetup runs and kept for later sessions.
        My.Settings.LastSelectedVideo = CStr(sender.Tag)
        My.Settings.Save()
        CaptureImageSetup()
    End Sub

    Private Sub btnPicChange_Click(sender As Object, e As EventArgs) Handles btnPicChange.Click

        ' Without edit rights the click does nothing and no menu is shown.
        If Not LoggedInUser.CanEdit() Then
            Exit Sub
        End If

        Dim pt As New Point(0, 0)
        ' The image menu opens at the button's top-left corner.
        cmdEmpImage.Show(btnPicChange, pt)

    End Sub

    Private Sub btnPicDelete_Click(sender As Object, e As EventArgs) Handles btnPicDelete.Click
        Dim sMsg As String

        If Not LoggedInUser.CanEdit() Then
            MsgBox("Only administrators can delete pictures")
            Exit Sub
        End If

        sMsg = GetLocalizedResource("frmMain_5958_Delete_this_image")
        MsgBox(sMsg, MsgBoxStyle.YesNo)
    End Sub

    Private Sub btnPicCrop_Click(sender As Object, e As EventArgs) Handles btnPicCrop.Click
        ' GetCroppedImage returns Nothing when no crop is made or the same instance when nothing
        ' changed; only a different bitmap replaces the photo and marks the record dirty.
        If picEmp.Image Is Nothing = False Then
            Dim frm As New XPressEntryForms.frmCropImage
            Dim bmpImage As Bitmap
            bmpImage = frm.GetCroppedImage(picEmp.Image, False)
            If bmpImage Is Nothing = False Then
                If Not bmpImage Is picEmp.Image Then
                    ClearPictureBox(picEmp)
                    Try
                        setImageIntoPicRect(bmpImage, picEmp, m_picEmpRect)
                        m_bImageChanged = True
                        RecordIsDirty()
                    Catch ex As Exception
                        ' If placing the image fails, the box is repainted in its cleared state
                        ' and the image flag stays unset.
                        picEmp.Invalidate()
                    End Try
                End If
            End If
        End If
    End Sub

#End Region

#Region "Picturecontrol and snapshot"


    Private Sub btnCapture_Click(sender As Object, e As EventArgs) Handles btnCapture.Click

        ' The button text works as a three-state switch compared against localized strings: Snap
        ' takes a photo and becomes Again, Again disables Save, clears the image flag and restarts
        ' the preview as Snap, and Capture starts the preview.
        If btnCapture.Text = GetLocalizedResource("frmMain_4989_Snap") Then
            RecordIsDirty()
            btnCapture.Text = GetLocalizedResource("frmMain_5249_Again")
            SnapPicture()
            picEmp.Visible = True
            picVideoPreview.Visible = False
            m_bImageChanged = True
        ElseIf btnCapture.Text = GetLocalizedResource("frmMain_5249_Again") Then
            btnCapture.Text = GetLocalizedResource("frmMain_4989_Snap")
            btnSave.Enabled = False
            m_bImageChanged = False
            CaptureImageSetup()
        ElseIf btnCapture.Text = GetLocalizedResource("frmMain_4984_Capture") Then


            CaptureImageSetup()
        End If

    End Sub


    Private Sub SelectExistingImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectExistingImageToolStripMenuItem.Click

        Dim openFD As New OpenFileDialog
        ' The dialog starts in the current user's Pictures folder.
        openFD.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Dim result As DialogResult = openFD.ShowDialog()

        If result = DialogResult.OK Then
            Try
                ' Image.FromFile throws for a missing or unreadable file; the error is shown and
                ' the image flag and dirty state stay unchanged.
                Me.picEmp.Image = Nothing
                setImageIntoPicRect(Image.FromFile(openFD.FileName), picEmp, m_picEmpRect)
                m_bImageChanged = True
                RecordIsDirty()
            Catch ex As Exception
                MsgBox(GetLocalizedResource("frmMain_6005_Error_Loading_Image_") & ex.Message)
            End Try
        End If
    End Sub


    Private Sub picEmp_DoubleClick(sender As Object, e As EventArgs) Handles picEmp.DoubleClick

        ' Bold 9-point Arial is the font passed for the clipboard notice.
        Dim font As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point, 0)
        CopyImageToClipboard(picEmp, txtDataCopy, font, GetLocalizedResource("frmMain_13174_Copied_To_Clipboard"))

    End Sub

    Private Sub btnConfigurePrinter_Click(sender As Object, e As EventArgs) Handles btnConfigurePrinter.Click
        Dim pd As New PrintDialog()
        If pd.ShowDialog() = DialogResult.OK Then
            ' Only the chosen printer's default page settings are serialized and saved; cancelling
            ' the dialog keeps the stored settings.
            My.Settings.SerializedPrinterSettings = bp.SerializePrintObject(Of PageSettings)(pd.PrinterSettings.DefaultPageSettings)
            My.Settings.Save()
        End If
    End Sub


#End Region

End Class
