' Fills the badge grid and handles saving, deleting and checking a user record and its badges,
' picture, access group and zones through g_cXPEAPIService, and drives a camera preview for taking
' the user's photo. SaveUser is the main path. It validates the form, copies the text boxes into
' m_SelectedUserData, saves the user, then saves UDF values and the picture. In adding mode it
' also saves a first badge, an access group and zones. In updating mode it saves the pending badge
' edits and removals instead. Form-level state ties these together: m_uiModeCurrent picks the
' branch, m_bImageChanged (set by SnapPicture) decides whether a picture is uploaded, and
' videoSource is shared by the camera methods.
Imports XPressEntryAPIServiceInterface
Imports System.ServiceModel
Imports Ralvaria.Encryption
Imports Ralvaria.Models
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Forms.modImageProcessing
Imports AForge.Video
Imports AForge.Video.DirectShow
Imports Ralvaria.Forms
Imports XPressEntry.modXPEDataTypes
Imports XPressEntryForms.modLibrary
Imports XPressReportsBackend
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmEnroll
    Inherits DockContent
    Implements IUserDockInterface

#Region "Private Methods"

#Region "FIll Grid Methods"

    ''' <summary>
    ''' Rebuilds the badge grid from m_lstBadges, then sets which columns are shown and their
    ''' headers from m_Settings. Rows are cleared first, so calling it again replaces the grid and
    ''' does not add to it.
    ''' </summary>
    Private Sub FillBadgesGrid()
        dgvBadges.Rows.Clear()
        ' The badge type column's list is filled from m_lstBadgeTypes before any rows are added,
        ' so each row's badge type cell can find its value among the items.
        Dim cbTemp As DataGridViewComboBoxColumn = dgvBadges.Columns("colBadgeType")
        cbTemp.Items.Clear() 'Needed because the grid does not clear rows when populating from server.
        If m_lstBadgeTypes IsNot Nothing Then
            For Each btData As BadgeTypeData In m_lstBadgeTypes
                cbTemp.Items.Add(New ItemWithID(btData.name, btData.id))
            Next
        End If

        cbTemp.ValueMember = "ID"
        cbTemp.DisplayMember = "NAME"
        If m_lstBadges IsNot Nothing AndAlso m_lstBadges.Count > 0 Then
            For Each bData As BadgeData In m_lstBadges
                Dim sExpirationDate As String = ""
                ' A date is shown only when it has a value on or after the cutoff. A missing
                ' value, or an earlier one such as Date.MinValue, leaves the cell blank.
                If (bData.expiration_date.HasValue AndAlso Not bData.expiration_date >= New Date(1980, 1, 1)) OrElse Not bData.expiration_date.HasValue Then
                    sExpirationDate = ""
                Else
                    sExpirationDate = bData.expiration_date.Value
                End If
                Dim sLastUsedDate As String = ""
                ' Same rule as the expiration date, applied to activation_date, which is shown in
                ' the last-used column.
                If (bData.activation_date.HasValue AndAlso Not bData.activation_date >= New Date(1980, 1, 1)) OrElse Not bData.activation_date.HasValue Then
                    sLastUsedDate = ""
                Else
                    sLastUsedDate = bData.activation_date.Value
                End If
                ' The array has indexes 0 to 10, so it holds 11 values. They are added by
                ' position, so their order must match the grid's column order.
                Dim sCells(10) As String
                sCells(0) = bData.external_id 'External ID (Correlates to API Object External ID) 
                sCells(1) = bData.id
                sCells(2) = bData.badge_no
                sCells(3) = bData.badge_field_data_1
                sCells(4) = bData.badge_field_data_2
                sCells(5) = bData.badge_field_data_3
                sCells(6) = sLastUsedDate
                sCells(7) = sExpirationDate
                sCells(8) = bData.invalid
                sCells(9) = "" 'Can't send External, so blank on client
                sCells(10) = bData.facility_code
                dgvBadges.Rows.Add(sCells)
                ' The new row is always the last one, so its index is Count - 1. The badge type is
                ' set by column name after the row is added.
                Dim iRow = dgvBadges.Rows.Count - 1
                dgvBadges.Rows(iRow).Cells("colBadgeType").Value = bData.badge_type_id.ToString

            Next
        End If
        ' The battery column is always hidden here, whatever the settings say.
        dgvBadges.Columns("colBattery").Visible = False
        If m_Settings.BShowBadgeExternalIdInGrid Then
            dgvBadges.Columns("colExternalID").Visible = True
        Else
            dgvBadges.Columns("colExternalID").Visible = False
        End If
        dgvBadges.Columns("colFacilityCode").Visible = m_Settings.BShowFacilityCodeInGrid
        dgvBadges.Columns("colBDF1").Visible = m_Settings.BShowBDF1
        If m_Settings.BShowBDF1 Then
            ' When a badge data field is shown, its header takes the name parsed from the matching
            ' setting by UDFWithType.
            dgvBadges.Columns("colBDF1").HeaderText = New UDFWithType(m_Settings.BDFWithType1).sName
        End If
        dgvBadges.Columns("colBDF2").Visible = m_Settings.BShowBDF2
        If m_Settings.BShowBDF2 Then
            dgvBadges.Columns("colBDF2").HeaderText = New UDFWithType(m_Settings.BDFWithType2).sName
        End If
        dgvBadges.Columns("colBDF3").Visible = m_Settings.BShowBDF3
        If m_Settings.BShowBDF3 Then
            dgvBadges.Columns("colBDF3").HeaderText = New UDFWithType(m_Settings.BDFWithType3).sName
        End If

    End Sub

#End Region

#Region "User CRUD Methods"

    ''' <summary>
    ''' Shows the picture already loaded into m_picture. It does nothing when the user's picture_id
    ''' is below 1. If m_picture exists but its bytes are Nothing, the picture box and buttons are
    ''' left as they were.
    ''' </summary>
    Private Sub PopulatePictureFromServer()
        If m_SelectedUserData.picture_id < 1 Then 'There is no Picture
        Else 'There is a picture, so get it from the server.
            Dim sErr As String = ""
            Try
                'm_picture will have gotten set with the picture when they Find all users.
                If m_picture IsNot Nothing Then
                    If m_picture.picture IsNot Nothing Then
                        setImageIntoPicRect(ByteArrayToImage(m_picture.picture), picEmp, m_picEmpRect)
                        btnPicDelete.Enabled = True
                        btnPicChange.Enabled = True
                    End If
                Else
                    setImageIntoPicRect(My.Resources.blank_face, picEmp, m_picEmpRect)
                    btnPicDelete.Enabled = False
                    btnPicChange.Enabled = False
                End If
                ' Clears the change flag so that simply displaying the loaded picture does not
                ' make SaveUser upload it again.
                m_bImageChanged = False
            Catch ex As Exception
                If String.IsNullOrEmpty(sErr) Then sErr = ex.Message
                AddToDatabaseLog(sErr, LOG_TYPE.ERR_LOG)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when every step it ran succeeded. Each later step runs only if the earlier
    ''' ones succeeded, and sErr collects the messages shown to the user. When a later step fails,
    ''' the user record may already have been saved.
    ''' </summary>
    Private Function SaveUser() As Boolean
        Dim sErr As String = ""
        Dim bSuccess As Boolean = VerifyGoodData(sErr)
        If Not bSuccess Then
            MsgBox("Failed to Enroll User.  Please correct the following issues: " & sErr)
            Return False
        End If
        ' In updating mode the existing object is kept so its id is reused and the service updates
        ' it. In adding mode a fresh UserData is created and the service creates a new record.
        If m_uiModeCurrent = UI_MODES.UPDATING Then 'Get the existing object first, since it already has an ID

            If m_SelectedUserData Is Nothing Then
                m_SelectedUserData = New UserData
            Else
                'give it our changes data.
            End If
        ElseIf m_uiModeCurrent = UI_MODES.ADDING Then
            m_SelectedUserData = New UserData
        End If
        With m_SelectedUserData
            .first_name = txtFirstName.Text
            .last_name = txtLastName.Text
            .mi = txtMI.Text
            ' When nothing is selected, -1 is stored. The remembered-default settings below are
            ' written only for ids above 0, so -1 never replaces a saved default.
            .company_id = If(cboCompany.SelectedItem Is Nothing, -1, cboCompany.SelectedItem.id)
            .user_profile_id = If(cboUserProfiles.SelectedItem Is Nothing, -1, cboUserProfiles.SelectedItem.id)
            .employee_no = txtEmployeeNo.Text
            If .company_id > 0 Then
                My.Settings.LastCompanyAdded = .company_id 'Seeds the last company added to new user.
                My.Settings.Save()
            End If
            If .user_profile_id > 0 Then
                My.Settings.LastUserProfileAdded = .user_profile_id 'Seeds the last company added to new user.
                My.Settings.Save()
            End If

            .telephone = txtPhone.Text
            .telephone_cell = txtPhoneCell.Text
            .address_line_1 = txtAddress.Text
            .address_line_2 = txtAddressContd.Text
            .address_city = txtAddressCity.Text
            .state = txtAddressState.Text
            .address_zip = txtAddressZip.Text
        End With
        Try
            bSuccess = g_cXPEAPIService.UpdateOrCreateDataObject(m_SelectedUserData, sErr)
        Catch ex As Exception
            sErr = ex.Message
            bSuccess = False
            ' Only an exception marks the service connection as failed. A False result from the
            ' service only shows a message.
            UpdateServiceStatus(False, CONNECTION_STATUS.ERR_OTHER, sErr)
        End Try
        ' Nothing else is saved against a user that the service did not save.
        If Not bSuccess Then
            MsgBox("Failed to Save User: " & sErr)
            Return False
        End If

        ' UDF values need the id the saved user now holds, so this step must follow the user save.
        bSuccess = SaveUDFValues(m_SelectedUserData.id, sErr)
        Dim pData As PictureData = Nothing
        If m_bImageChanged Then
            If bSuccess Then 'Dont even try this if UDFs saving failed.
                bSuccess = AddOrUpdatePicture(m_SelectedUserData, sErr, pData)
            End If
            If Not bSuccess Then
                MsgBox("Failed to Save picture: " & sErr)
            End If
        End If
        If m_uiModeCurrent = UI_MODES.ADDING Then 'Add a badge
            ' The new badge is built even when the badge number is empty. In that case AddBadge
            ' returns True without saving anything.
            Dim bData As New BadgeData()

            bData.id = -1
            bData.badge_no = txtBadgeNumber.Text
            bData.badge_type_id = ItemWithID.GetComboIDValue(cboBadgeType, -1)
            bData.facility_code = nudFacilityCode.Value
            bData.user_id = m_SelectedUserData.id
            ' The activation date is today with the time removed.
            bData.activation_date = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
            bData.expiration_date = New Date(2030, 1, 1)
            If bSuccess Then
                ' bData is passed ByRef and replaced by the object the service returns. This is
                ' what gives it the id that the print check below reads.
                bSuccess = AddBadge(bData, sErr)
            End If

            ' The group is added only when a group is selected and the badge step succeeded.
            If cboAccessGroup.SelectedIndex > -1 AndAlso bSuccess Then 'We are selecting an access group to add the user to.
                bSuccess = AddAccessGroup(m_SelectedUserData, sErr)
            End If
            If bSuccess Then
                bSuccess = AddUserZoneDataFromCLB(sErr)
            End If
            If Not bSuccess Then
                AddToDatabaseLog(sErr, LOG_TYPE.ERR_LOG)
            Else
                ' Printing needs auto print turned on, a selected profile with a badge layout id
                ' above 0, and a badge that was really created. When the badge number was empty,
                ' bData.id stays -1 and nothing is printed.
                If m_Settings.AutoPrintOnEnroll Then 'print the badge.
                    If cboUserProfiles.SelectedIndex > -1 Then
                        Dim uProf As UserProfileData = cboUserProfiles.Items(cboUserProfiles.SelectedIndex)
                        If uProf.badge_layout_id > 0 Then
                            ' cData is set from the selected company but is not passed to
                            ' PrepareAndPrintBadge.
                            Dim cData As CompanyData = Nothing
                            If cboCompany.SelectedItem IsNot Nothing Then
                                cData = cboCompany.SelectedItem
                            End If
                            If bData IsNot Nothing AndAlso bData.id > 0 Then 'We added a badge at least.
                                If Not PrepareAndPrintBadge(uProf.badge_layout_id, bData.id, m_SelectedUserData.id, sErr) Then
                                    MsgBox("Failed to print Badge" & vbCrLf & sErr)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Else 'Updating
            ' The pending edit and removal lists are filled elsewhere. Only the items that were
            ' saved leave them, so failed items are tried again on the next save.
            If m_lBadgeDataToEdit.Count > 0 Then
                Dim sErrBadge As String = ""
                ' ToList takes a copy, so items can be removed from m_lBadgeDataToEdit inside the
                ' loop without breaking the enumeration.
                For Each freshBadge In m_lBadgeDataToEdit.ToList()
                    If UpdateBadge(freshBadge, sErrBadge) Then
                        m_lBadgeDataToEdit.Remove(freshBadge)
                    Else
                        bSuccess = False
                        sErr &= "Failed to update badge " & freshBadge.badge_no & " " & sErrBadge & vbCrLf
                    End If
                Next

            End If
            If m_liBadgesToRemove.Count > 0 Then
                For Each iBadgeID In m_liBadgesToRemove.ToList()
                    ' Delete errors are written into the shared sErr. A later success can
                    ' overwrite the message, and the added text then follows it.
                    If DeleteBadge(iBadgeID, sErr) Then
                        m_liBadgesToRemove.Remove(iBadgeID)
                    Else
                        bSuccess = False
                        sErr &= "Failed to delete badge."
                    End If
                Next
            End If
        End If
        ' The failure message is shown here once for all the later steps, after the earlier ones
        ' each showed their own message.
        If Not bSuccess Then MsgBox("Failed to Save User: " & sErr)
        Return bSuccess
    End Function

    ''' <summary>
    ''' Returns False, the default Boolean value, when no user is selected, and never calls the
    ''' service in that case.
    ''' </summary>
    Private Function DeleteUser(ByRef sErr As String) As Boolean
        If m_SelectedUserData IsNot Nothing Then
            Return g_cXPEAPIService.DeleteDataObject(ApplicationDataTypes.USERS, m_SelectedUserData.id, sErr)
        End If
    End Function

#End Region

#Region "Badge CRUD Methods"

    ''' <summary>
    ''' An empty badge number counts as success so that enrolling a user without a badge does not
    ''' fail. Success is judged only by whether the service returned an object.
    ''' </summary>
    Private Function AddBadge(ByRef bData As BadgeData, ByRef sErr As String) As Boolean
        If String.IsNullOrEmpty(bData.badge_no) Then Return True
        Try
            bData = g_cXPEAPIService.CreateDataObject(ApplicationDataTypes.BADGES, bData, sErr)
            Return bData IsNot Nothing
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try

    End Function
    Private Function UpdateBadge(bData As BadgeData, ByRef sErr As String) As Boolean
        Return g_cXPEAPIService.UpdateOrCreateDataObject(bData, sErr)
    End Function
    Private Function DeleteBadge(iBadge As Integer, ByRef sErr As String) As Boolean
        Return g_cXPEAPIService.DeleteDataObject(ApplicationDataTypes.BADGES, iBadge, sErr)
    End Function
#End Region

#Region "Picture CRUD Methods"

    ''' <summary>
    ''' Builds the upload object from the image now in picEmp, or returns Nothing when there is no
    ''' image. The id is set to -1 so that the save creates a new record.
    ''' </summary>
    Private Function GetPictureDataFromPicture() As PictureData
        Dim pData As PictureData = Nothing
        If picEmp.Image IsNot Nothing Then
            pData = New PictureData
            Dim bArrayPictureData = ConvertImageToByteArray(picEmp.Image)
            pData.id = -1
            ' Images over one million bytes are shrunk first. The thumbnail and tiny versions are
            ' then made from the shrunk bytes. For example, a 1.5 MB capture is reduced before the
            ' stored size and both smaller copies are computed.
            If bArrayPictureData.Length > 1000000 Then 'Too big to send to the server, or store in the database. Resize it.
                bArrayPictureData = ConvertPictureToThumbnail(bArrayPictureData)
            End If
            pData.picture = bArrayPictureData
            pData.picture_size = bArrayPictureData.Length
            pData.thumbnail = ConvertPictureToThumbnail(bArrayPictureData, 200, 50)
            pData.tiny = ConvertPictureToThumbnail(bArrayPictureData, 50, 80, True)
        End If
        Return pData
    End Function

    ''' <summary>
    ''' Saves in two steps: first the picture, then the user with its new picture_id. A failure in
    ''' the first step leaves the user unchanged. When there is no image, it returns True and pData
    ''' is left as Nothing.
    ''' </summary>
    Private Function AddOrUpdatePicture(uData As UserData, ByRef sErr As String, ByRef pData As PictureData) As Boolean
        pData = GetPictureDataFromPicture()
        If pData Is Nothing Then Return True
        Dim bSuccess As Boolean = False
        Try
            bSuccess = g_cXPEAPIService.UpdateOrCreateDataObject(pData, sErr)
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
        If bSuccess Then
            ' Copies whatever id pData holds after the save, so the user record points to the
            ' picture that was just stored.
            uData.picture_id = pData.id
            Try
                bSuccess = g_cXPEAPIService.UpdateOrCreateDataObject(uData, sErr)
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End If
        Return bSuccess

    End Function

#End Region

#Region "Group User Methods"

    ''' <summary>
    ''' Adds the user to the selected access group. It returns True without calling the service when
    ''' no group is selected or the selected item's id is -1.
    ''' </summary>
    Private Function AddAccessGroup(uData As UserData, ByRef sErr As String) As Boolean
        If cboAccessGroup.SelectedIndex < 0 Then Return True
        Dim bSuccess As Boolean = False
        Dim gData As New GroupUserData
        gData.group_id = ItemWithID.GetComboIDValue(cboAccessGroup, -1)

        If gData.group_id = -1 Then Return True
        ' The group is remembered as the default before the service call, so it is stored even if
        ' adding the user to the group then fails.
        My.Settings.LastAccessGroupAdded = gData.group_id
        My.Settings.Save()

        gData.user_id = uData.id
        gData.id = -1

        Try
            bSuccess = g_cXPEAPIService.UpdateOrCreateDataObject(gData, sErr)
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Links the user to every zone checked in clbZones. A False result lets the loop carry on with
    ''' the other zones, but an exception returns at once. sErr holds the last error.
    ''' </summary>
    Private Function AddUserZoneDataFromCLB(ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        Dim lZonesSelected As New List(Of ZoneData)
        If clbZones.Items.Count > 0 Then
            For iLoop = 0 To clbZones.Items.Count - 1
                If clbZones.GetItemChecked(iLoop) Then
                    lZonesSelected.Add(clbZones.Items(iLoop))
                End If
            Next
        End If
        If lZonesSelected.Count < 1 Then Return True
        For Each zData In lZonesSelected
            Dim tzTemp As New UserZoneData()
            tzTemp.zone_id = zData.id
            tzTemp.user_id = m_SelectedUserData.id
            Try
                If Not g_cXPEAPIService.UpdateOrCreateDataObject(tzTemp, sErr) Then bSuccess = False
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        Next
        Return bSuccess
    End Function

#End Region


    ''' <summary>
    ''' Checks every rule and reports them all together in sErr, one per line. Focus goes to the
    ''' first empty name field. The error labels are only shown here, not hidden.
    ''' </summary>
    Private Function VerifyGoodData(ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        If String.IsNullOrEmpty(txtFirstName.Text) Then
            lblErrFirstName.Visible = True
            SetFocusToTextBox(txtFirstName)
            sErr &= "First Name Empty" & vbCrLf
            bSuccess = False
        End If
        If String.IsNullOrEmpty(txtLastName.Text) Then
            lblErrLastName.Visible = True
            ' bSuccess is still True only if the first name passed, so focus stays on the first
            ' name when both are empty.
            If bSuccess Then 'If First Name isn't set, no need to configure focus based on last name.

                SetFocusToTextBox(txtLastName)
            End If
            sErr &= "Last Name Empty" & vbCrLf
            bSuccess = False
        End If
        If Not VerifyGoodBadgeData(txtBadgeNumber.Text, sErr) Then
            bSuccess = False
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' An empty badge number passes. Otherwise the number fails if any badge that is not deleted
    ''' already has it. If the lookup returns Nothing, the number passes.
    ''' </summary>
    Private Function VerifyGoodBadgeData(sBadgeNo As String, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = True
        If Not String.IsNullOrEmpty(sBadgeNo) Then
            ' Each single quote is doubled so the number stays inside the quoted value. For
            ' example, O'1 becomes 'O''1'.
            Dim sWhere = "badge_no = '" & sBadgeNo.Replace("'", "''") & "' AND deleted_at IS NULL"
            Dim lBadges As List(Of BaseData) = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.BADGES, sWhere, 1, -1, "", sErr, "")
            If lBadges IsNot Nothing Then
                If lBadges.Count > 0 Then
                    sErr &= "Badge Number in use!"
                    Return False
                End If
            End If
        End If
        Return bSuccess
    End Function

#Region "Video/Pictures"
    ' This method is called by the camera on each new frame.
    Private Sub VideoSource_NewFrame(ByVal sender As Object, ByVal eventargs As NewFrameEventArgs)
        ' Assign the new image to the PictureBox on its own thread, and release the frame it replaces.
        Dim bmFrame = CType(eventargs.Frame.Clone(), Bitmap)
        ' The frame is cloned on the camera's thread, while the event is still running.
        ' BeginInvoke then swaps it into the preview on the UI thread.
        picVideoPreview.BeginInvoke(Sub()
                                        Dim bmOld = picVideoPreview.Image
                                        picVideoPreview.Image = bmFrame
                                        ' The old bitmap is disposed only after the preview has
                                        ' been given the new one, so the control never draws an
                                        ' image that has already been disposed.
                                        If bmOld IsNot Nothing Then bmOld.Dispose()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Takes the current preview frame as the user's picture, sets m_bImageChanged so SaveUser
    ''' uploads it, and marks the record as changed. If the preview has no image, Clone throws, and
    ''' the catch stops the video and shows the error.
    ''' </summary>
    Private Sub SnapPicture()
        Try

            ' Clone the frame and  assign to the PictureBox.
            DisposePicture()
            ' The clone is made before StopVideo runs and before the preview is cleared, so the
            ' snapped picture does not depend on the preview bitmap.
            Dim bmTemp = CType(picVideoPreview.Image.Clone(), Bitmap)
            If picEmp.Image IsNot Nothing Then
                picEmp.Image.Dispose()
            End If
            m_bImageChanged = True

            pnlImageCapture.Hide()
            setImageIntoPicRect(bmTemp, picEmp, m_picEmpRect)
            RecordIsDirty()
            StopVideo()
            picVideoPreview.Image = Nothing
            picVideoPreview.Invalidate()

        Catch ex As Exception
            StopVideo()
            MsgBox("Failed to Snap picture: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The picture box is cleared before the old image is disposed, so the box never keeps a
    ''' reference to a disposed image. Any errors are ignored.
    ''' </summary>
    Private Sub DisposePicture()
        Try
            Dim imgOld = picEmp.Image
            picEmp.Image = Nothing
            If imgOld IsNot Nothing Then
                imgOld.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the camera saved in My.Settings, subscribes to new frames, picks a video mode and
    ''' shows the capture panel. Any stream already running is stopped first.
    ''' </summary>
    Private Sub CaptureImageSetup()
        StopVideo()
        If Not String.IsNullOrEmpty(My.Settings.CameraToUse) Then
            Try
                videoSource = New VideoCaptureDevice(My.Settings.CameraToUse)
            Catch ex As Exception
                MsgBox("Failed to open Camera.  Please check to make sure the camera drivers are up to date, and the device is plugged in: " & ex.Message)
                Return
            End Try
        Else
            MsgBox("Camera not configured.  Please configure your camera in the settings of the application.")
            Return
        End If
        ' Removing the handler before adding it means each new frame calls VideoSource_NewFrame
        ' once, even if this method runs again.
        RemoveHandler videoSource.NewFrame, AddressOf VideoSource_NewFrame
        AddHandler videoSource.NewFrame, AddressOf VideoSource_NewFrame
        Dim lCap As List(Of VideoCapabilities) = videoSource.VideoCapabilities.ToList
        If lCap.Count > 0 Then
            ' A saved index of -1 or below falls back to the first capability. Any other value is
            ' used directly as an index into the list.
            If My.Settings.CameraSettingsToUse > -1 Then
                videoSource.VideoResolution = lCap.Item(My.Settings.CameraSettingsToUse)
            Else
                videoSource.VideoResolution = lCap.Item(0)
            End If
            ' When the device reports no capabilities, the video is not started, but the panel is
            ' still shown.
            videoSource.Start()
        End If

        pnlImageCapture.Visible = True
        pnlImageCapture.BringToFront()
        picVideoPreview.Visible = True
        btnCapture.Text = GetLocalizedResource("frmMain_4989_Snap")
    End Sub

    Private Sub StopVideo()
        If videoSource IsNot Nothing Then

            If videoSource.IsRunning Then
                videoSource.Stop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the camera and hides the capture panel. It also clears and disposes the image in
    ''' picEmp before showing picEmp again.
    ''' </summary>
    Private Sub CancelSnap()
        StopVideo()
        DisposePicture()

        pnlImageCapture.Hide()
        picEmp.Show()
        picVideoPreview.Hide()
        btnCapture.Text = GetLocalizedResource("frmMain_4984_Capture")
    End Sub

    ''' <summary>
    ''' Stops the camera and clears both the preview and picEmp. Any errors are ignored so the
    ''' cleanup can always finish.
    ''' </summary>
    Private Sub CaptureImageDestroy()
        Try
            StopVideo()
            picVideoPreview.Image = Nothing
            picVideoPreview.Invalidate()
            DisposePicture()
            pnlImageCapture.Visible = False
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Handling the event and returning keeps the grid from showing its default error dialog when a
    ''' cell value, such as a badge type, does not match the column.
    ''' </summary>
    Private Sub dgvBadges_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvBadges.DataError
        Return

    End Sub
    'This thing will hide our UDF Controls based on what profile is selected.
    'It will get executed from the cboUserProfiles.SelectedIndexChanged.
    Public Sub ShowOrHideUDFControlsByUserProfile(iUserProfileID As Integer)
        ' Layout is suspended while visibility changes, so the panel lays itself out once, when
        ' layout resumes.
        Me.flpUDF.SuspendLayout()

        For i = Me.flpUDF.Controls.Count - 1 To 0 Step -1
            Dim cControl = Me.flpUDF.Controls(i)
            ' Controls with no tag or a string tag are skipped. Every other tag is treated as a
            ' UDFData.
            If cControl.Tag Is Nothing Then
                Continue For
            End If
            If TypeOf cControl.Tag Is String Then
                Continue For
            End If
            Dim udfD As UDFData = cControl.Tag
            ' A field with no profile list is shown for every profile.
            If String.IsNullOrEmpty(udfD.user_profile_ids) Then 'We have no limitations in our user profile.
                cControl.Visible = True
            Else
                Dim sProfiles = udfD.user_profile_ids
                If Not String.IsNullOrEmpty(sProfiles) Then
                    ' The list is split on commas, and each part is compared as a number. For
                    ' example, with "3,7", profile 7 shows the control and profile 5 hides it.
                    Dim aProfiles = sProfiles.Split(",")
                    Dim bFound As Boolean = False
                    For Each sProfile In aProfiles
                        If CInt(sProfile) = iUserProfileID Then
                            bFound = True
                            cControl.Visible = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        cControl.Visible = False
                        Continue For
                    End If
                End If
            End If
        Next
        Me.flpUDF.ResumeLayout()
    End Sub

End Class
