' Builds and fills the per-person custom field panel: for each field definition in m_lstUDFs a
' hidden template panel (checkbox, text with optional status, or date text) is cloned into flpUDF,
' and the clone's Tag holds its UDFData. The loops below treat any child whose Tag is not a String
' as such a field panel, matching fields by ID. FillUDFsForUser loads a person's stored rows into
' the panels through SetUDFValue(UsersUDFsData), which also parks each row ID in a child control's
' Tag. GetUDFValues reads the panels back into records with those IDs, and SaveUDFValues sends or
' deletes them. The rest of the class holds a pop-up calendar for date fields, adding a company,
' and printer and camera menu handlers.
Imports System.Data.SqlClient
Imports XPressEntryForms
Imports XPressEntryAPIServiceInterface
Imports Ralvaria.Forms
Imports Ralvaria.Models
Imports Ralvaria.Models.modXPEModelDataTypes
Imports Ralvaria.Utilities.modUtility
Imports XPressEntryClient.modServiceInterface
Imports System.Globalization
Imports System.Drawing.Printing
Imports Ralvaria.Encryption
Imports Ralvaria.Authentication.modRalvaria.modAuthentication
Imports XPressReportsBackend.modReportsFunctions

Partial Public Class frmEnroll
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region "Class vars"
#End Region

    Private Enum UI_MODES As Integer
        SELECTING = 0
        ADDING = 1
        UPDATING = 2
    End Enum

#Region "UDF Code"
    ''' <summary>
    ''' Rebuilds the panel from m_lstUDFs, keeping only the template children tagged "clone". The
    ''' loop runs from the last index down because RemoveAt shifts later children left, so a forward
    ''' loop would skip the one after each removal. New panels are appended in list order after the
    ''' kept templates.
    ''' </summary>
    Public Sub AddUDFControlsToFlowLayoutPanel()
        'Clear everything except for clone items
        For loop_index = flpUDF.Controls.Count - 1 To 0 Step -1
            Dim ctr As Control = flpUDF.Controls.Item(loop_index)
            ' Anything without the exact string Tag "clone" is removed and disposed, including
            ' children with a Nothing or non-string Tag.
            If ctr.Tag Is Nothing OrElse Not TypeOf (ctr.Tag) Is String OrElse ctr.Tag <> "clone" Then
                flpUDF.Controls.RemoveAt(loop_index)
                ctr.Dispose()
            End If
        Next
        ' With no field list, only the templates are left.
        If m_lstUDFs IsNot Nothing Then
            For Each udfField In m_lstUDFs
                CreateAndAddUDFControl(udfField)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Brings one existing field panel in line with a changed definition, matched by ID. A blank
    ''' name hides the panel. A type change rebuilds the panel in the same position. A name-only
    ''' change retitles it in place. If no panel has that ID, nothing is added.
    ''' </summary>
    Private Sub UpdateUDFControl(ByVal udf As UDFData)
        'Find it by existing tag
        Dim udfIndexToBeRemovedIfNeeded = -1

        For loop_index = 0 To flpUDF.Controls.Count - 1
            Dim ctr = flpUDF.Controls.Item(loop_index)
            If Not TypeOf (ctr.Tag) Is String Then
                Dim existingUdf As UDFData = ctr.Tag
                If existingUdf.ID = udf.ID Then
                    If Not String.IsNullOrEmpty(udf.name) Then
                        ctr.Visible = True
                    Else
                        ctr.Visible = False
                    End If

                    If existingUdf.udf_type <> udf.udf_type Then
                        ' The index is kept so the rebuilt panel can be put back at the same place
                        ' after the loop; Exit For below stops the loop from reading indices that
                        ' shifted after RemoveAt.
                        udfIndexToBeRemovedIfNeeded = loop_index
                        flpUDF.Controls.RemoveAt(loop_index)
                        ctr.Dispose()
                    ElseIf existingUdf.name <> udf.name Then
                        'so udf type is the same but the name is different, update based on type
                        If udf.udf_type = UDFData.UDFTypes.BOOL Then
                            ' In a checkbox panel the checkbox is the first child, as
                            ' CloneControlAndSubControls keeps template order.
                            CType(ctr.Controls.Item(0), CheckBox).Text = udf.name
                        ElseIf udf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                            For Each subc As Control In ctr.Controls
                                If TypeOf (subc) Is Label Then
                                    subc.Text = udf.name
                                    Exit For
                                End If
                            Next
                        ElseIf udf.udf_type = UDFData.UDFTypes.TEXT Then
                            ' The text panel's title label is found by the name it had on the
                            ' template.
                            ctr.Controls("lblTextBoxClone").Text = udf.name
                        End If
                    End If

                    ' Later lookups compare against this Tag, so the new definition must replace
                    ' the old one.
                    ctr.Tag = udf
                    Exit For
                End If
            End If
        Next
        If udfIndexToBeRemovedIfNeeded > -1 Then
            CreateAndAddUDFControl(udf, udfIndexToBeRemovedIfNeeded)
        End If
    End Sub

    ''' <summary>
    ''' Clones the template panel for the field's type, sets captions and visibility, and hooks
    ''' every editable child to RecordIsDirty. With iLocationToReplace at -1 the panel stays at the
    ''' end of flpUDF; otherwise it is moved to that index.
    ''' </summary>
    Private Sub CreateAndAddUDFControl(ByVal UDF As UDFData,
                                       Optional iLocationToReplace As Integer = -1)
        Dim pnl As Panel = Nothing
        If UDF.udf_type = UDFData.UDFTypes.BOOL Then
            pnl = CType(CloneControlAndSubControls(pnlCloneCheckBox), Panel)
            Dim cb = CType(pnl.Controls.Item(0), CheckBox)
            AddHandler cb.CheckedChanged, Sub()
                                              RecordIsDirty()
                                          End Sub
            cb.Text = UDF.name
            cb.Visible = True
            cb.Enabled = True
        ElseIf UDF.udf_type = UDFData.UDFTypes.TEXT Then
            pnl = CType(CloneControlAndSubControls(pnlCloneTextBox), Panel)
            ' The text template has two labels: the one named lblTextBoxClone carries the field
            ' name, and the other becomes the "Status" caption shown only when show_status is set.
            For Each subc As Control In pnl.Controls
                If TypeOf (subc) Is Label AndAlso subc.Name = "lblTextBoxClone" Then
                    subc.Text = UDF.name
                    subc.Visible = True
                ElseIf TypeOf (subc) Is Label Then
                    subc.Text = "Status"
                    subc.Visible = UDF.show_status
                ElseIf TypeOf (subc) Is TextBox Then
                    If subc.Name = "txtUDFValue" Then
                        subc.Visible = True
                        If Not UDF.show_status Then
                            ' Without a status box the value box spans both boxes plus a 6-pixel
                            ' gap; with widths 100 and 80 it becomes 186.
                            subc.Width = txtUDFValue.Width + txtUDFStatus.Width + 6
                        End If
                    Else
                        subc.Visible = UDF.show_status
                    End If
                    ' Both the value and the status box mark the record dirty.
                    AddHandler subc.TextChanged, Sub()
                                                     RecordIsDirty()
                                                 End Sub
                End If
                subc.Enabled = True
            Next
        ElseIf UDF.udf_type = UDFData.UDFTypes.TIMESTAMP Then
            pnl = CType(CloneControlAndSubControls(pnlCloneDTP), Panel)
            For Each subc As Control In pnl.Controls
                If TypeOf (subc) Is Label Then
                    subc.Text = UDF.name
                ElseIf TypeOf (subc) Is TextBox Then
                    ' Clicking the date text opens the shared calendar, which writes its choice
                    ' back into this box.
                    AddHandler subc.Click, AddressOf ShowUDFDateTimePicker
                    AddHandler subc.TextChanged, Sub()
                                                     RecordIsDirty()
                                                 End Sub
                End If
                subc.Enabled = True
                subc.Visible = True
            Next
        End If
        pnl.Enabled = True
        If Not String.IsNullOrEmpty(UDF.name) Then
            pnl.Visible = True
        Else
            pnl.Visible = False
        End If
        ' This Tag is what every other UDF method uses to recognise a field panel and its type.
        pnl.Tag = UDF
        flpUDF.Controls.Add(pnl)

        'if iLocationToReplace set it to that
        If iLocationToReplace > -1 Then
            ' SetChildIndex moves the panel from the end, where Add placed it, to the requested
            ' position.
            flpUDF.Controls.SetChildIndex(pnl, iLocationToReplace)
        End If
    End Sub

    ''' <summary>
    ''' Empties every field panel for a new person and drops stored row IDs, unlike ClearUDFValues,
    ''' which leaves them.
    ''' </summary>
    Private Sub ClearUDFFields()
        For Each udfctrl As Control In flpUDF.Controls
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim existingUdf As UDFData = udfctrl.Tag
            ' The stored row IDs in the checkbox, date box and text field name Tags belong to the
            ' person being cleared; left there, the next person's save would take over that person's rows.
            For Each c As Control In udfctrl.Controls
                ' For date panels every child's Tag is cleared, which includes the text box that
                ' holds the row ID.
                If TypeOf c Is CheckBox OrElse existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP OrElse c.Name = "lblTextBoxClone" Then c.Tag = Nothing
            Next

            If existingUdf.udf_type = UDFData.UDFTypes.BOOL Then
                Dim cb = CType(udfctrl.Controls.Item(0), CheckBox)
                cb.Checked = False
            Else
                If existingUdf.udf_type = UDFData.UDFTypes.TEXT Then
                    For Each subc As Control In udfctrl.Controls
                        If TypeOf (subc) Is TextBox Then
                            ' Only the first TextBox found is emptied.
                            subc.Text = ""
                            Exit For
                        End If
                    Next
                ElseIf existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                    For Each subc As Control In udfctrl.Controls
                        If TypeOf (subc) Is DateTimePicker Then
                            Dim dtp = CType(subc, DateTimePicker)
                            dtp.Value = Nothing
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns each field panel into a UsersUDFsData for iUserID, with the stored row ID from the
    ''' matching Tag when one is present. A checkbox holding -1 from the two-argument SetUDFValue
    ''' passes -1 as ID.
    ''' </summary>
    Private Function GetUDFValues(ByVal iUserID As Integer) As List(Of UsersUDFsData)
        Dim lstUDFVals As New List(Of UsersUDFsData)
        For Each udfctrl As Control In flpUDF.Controls
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim curValue = New UsersUDFsData
            Dim existingUdf As UDFData = udfctrl.Tag
            curValue.udf_id = existingUdf.ID
            curValue.user_id = iUserID

            If existingUdf.udf_type = UDFData.UDFTypes.BOOL Then
                Dim cb = CType(udfctrl.Controls.Item(0), CheckBox)
                If cb.Checked Then
                    ' A checkbox is sent as "1" when ticked and "0" otherwise.
                    curValue.value = "1"
                Else
                    curValue.value = "0"
                End If
                If cb.Tag IsNot Nothing Then
                    curValue.ID = CInt(cb.Tag)
                End If

                'Handle text now
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TEXT Then
                'Look for the udf value and status
                For Each subc As Control In udfctrl.Controls
                    ' The loop stops at the VALUE box, so the status is read only when the STATUS
                    ' box comes before it in the panel's child order.
                    If TypeOf (subc) Is TextBox AndAlso subc.Tag = "VALUE" Then
                        curValue.value = subc.Text
                        Exit For
                    ElseIf TypeOf (subc) Is TextBox AndAlso subc.Tag = "STATUS" Then
                        curValue.status = subc.Text
                    End If
                Next
                ' The text boxes' Tags name them, so the stored row ID is kept in the name label's Tag.
                If udfctrl.Controls("lblTextBoxClone").Tag IsNot Nothing Then
                    curValue.ID = CInt(udfctrl.Controls("lblTextBoxClone").Tag)
                End If

            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                'Look for the text box for the value
                For Each subc As Control In udfctrl.Controls
                    ' The first TextBox holds the date text, as written by the calendar in
                    ' yyyy-MM-dd form.
                    If TypeOf (subc) Is TextBox Then
                        curValue.value = subc.Text
                        If subc.Tag IsNot Nothing Then
                            curValue.ID = CType(subc.Tag, Integer)
                        End If
                        Exit For
                    End If
                Next
            End If

            ' BOOL fields always give "1" or "0" and so are always sent. An empty text or date
            ' field gives an entry only when it has a stored row, which the save then deletes.
            If Not String.IsNullOrEmpty(curValue.value) OrElse curValue.ID > 0 Then lstUDFVals.Add(curValue)
        Next
        ' For example, a text field emptied while its label holds row ID 12 gives value "" and ID
        ' 12; it is kept here, and SaveUDFValues deletes row 12.
        Return lstUDFVals
    End Function

    ''' <summary>
    ''' Sets one field from a bare value when no row ID is known. Here any non-blank value ticks a
    ''' checkbox, whereas the three-argument overload ticks it only for "1".
    ''' </summary>
    Public Sub SetUDFValue(ByVal udf As UDFData,
                           ByVal sValue As String)
        For Each udfctrl As Control In flpUDF.Controls
            'skip the label and the button
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim existingUdf As UDFData = udfctrl.Tag
            If existingUdf.ID <> udf.ID Then Continue For
            If existingUdf.udf_type = UDFData.UDFTypes.BOOL Then
                Dim cb = CType(udfctrl.Controls.Item(0), CheckBox)
                ' A value of "0" is non-blank after Trim, so it ticks the box.
                cb.Checked = sValue.Trim <> ""
                cb.Tag = -1 'need to set the ID since we don't know it here
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TEXT Then
                For Each subc As Control In udfctrl.Controls
                    If TypeOf (subc) Is TextBox Then
                        subc.Text = sValue
                        subc.Tag = -1 'need to set the ID since we don't know it here
                        Exit For
                    End If
                Next
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                For Each subc As Control In udfctrl.Controls
                    If TypeOf (subc) Is TextBox Then
                        subc.Text = sValue
                        subc.Tag = -1 'need to set the ID since we don't know it here
                        Exit For
                    End If
                Next
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Blanks every field through the three-argument SetUDFValue: checkboxes untick because "" is
    ''' not "1", and text, status and date boxes are emptied. Row ID Tags are left as they are.
    ''' </summary>
    Public Sub ClearUDFValues()
        For Each udfctrl As Control In flpUDF.Controls
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim existingUdf As UDFData = udfctrl.Tag
            SetUDFValue(existingUdf, "", "")
        Next
    End Sub

    ''' <summary>
    ''' Sets a field's value and status without touching any Tag.
    ''' </summary>
    Public Sub SetUDFValue(ByVal udf As UDFData,
                           ByVal sValue As String,
                           ByVal sStatus As String)

        For Each udfctrl As Control In flpUDF.Controls
            'skip the label and the button
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim existingUdf As UDFData = udfctrl.Tag
            If existingUdf.ID <> udf.ID Then Continue For
            If existingUdf.udf_type = UDFData.UDFTypes.BOOL Then
                Dim cb = CType(udfctrl.Controls.Item(0), CheckBox)
                cb.Checked = sValue.Trim = "1"
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TEXT Then
                'Look for the udf value and status
                For Each subc As Control In udfctrl.Controls
                    ' The box tagged "STATUS" takes sStatus; every other TextBox in a text panel
                    ' takes sValue.
                    If TypeOf (subc) Is TextBox AndAlso subc.Tag = "STATUS" Then
                        subc.Text = sStatus
                    ElseIf TypeOf (subc) Is TextBox Then
                        subc.Text = sValue
                    End If
                Next
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                For Each subc As Control In udfctrl.Controls
                    If TypeOf (subc) Is TextBox Then
                        subc.Text = sValue
                        Exit For
                    End If
                Next
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Loads one stored row into the panel whose field ID equals its udf_id, and records the row ID
    ''' where GetUDFValues reads it. Rows for fields with no panel are ignored.
    ''' </summary>
    Public Sub SetUDFValue(ByVal udfValue As UsersUDFsData)

        For Each udfctrl As Control In flpUDF.Controls
            'skip the label and the button
            If TypeOf (udfctrl.Tag) Is String Then Continue For
            Dim existingUdf As UDFData = udfctrl.Tag
            If existingUdf.ID <> udfValue.udf_id Then Continue For
            If existingUdf.udf_type = UDFData.UDFTypes.BOOL Then
                Dim cb = CType(udfctrl.Controls.Item(0), CheckBox)
                cb.Checked = udfValue.value.Trim = "1"
                ' Row IDs are kept in Tags so GetUDFValues can copy them back into the saved
                ' record.
                cb.Tag = udfValue.ID 'need to set the ID
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TEXT Then
                'Look for the udf value and status
                For Each subc As Control In udfctrl.Controls
                    If TypeOf (subc) Is TextBox AndAlso subc.Tag = "STATUS" Then
                        subc.Text = udfValue.status
                    ElseIf TypeOf (subc) Is TextBox Then
                        subc.Text = udfValue.value
                    End If
                Next
                ' The row ID of a text field goes on its title label.
                udfctrl.Controls("lblTextBoxClone").Tag = udfValue.ID
            ElseIf existingUdf.udf_type = UDFData.UDFTypes.TIMESTAMP Then
                For Each subc As Control In udfctrl.Controls
                    If TypeOf (subc) Is TextBox Then
                        subc.Text = udfValue.value
                        ' A date field's row ID is kept on its text box.
                        subc.Tag = udfValue.ID
                        Exit For
                    End If
                Next
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Copies a control and, recursively and depth-first, all of its children, adding each child
    ''' clone in the source's order so positional lookups such as Controls.Item(0) still hold.
    ''' </summary>
    Private Function CloneControlAndSubControls(ByVal ctr As Control) As Control
        Dim cloneCtr = ControlFactory.CloneCtrl(ctr)
        For Each subCtr As Control In ctr.Controls
            cloneCtr.Controls.Add(CloneControlAndSubControls(subCtr))
        Next
        Return cloneCtr
    End Function

    ''' <summary>
    ''' Sends the current panel values for iUser. An emptied field with a stored row is deleted, and
    ''' any non-empty value is updated or created. sErr keeps the last error message set. An
    ''' exception stops the remaining sends and returns False.
    ''' </summary>
    Private Function SaveUDFValues(ByVal iUser As Integer, ByRef sErr As String) As Boolean
        Dim bSuccess = True
        Dim lstUDFVals = GetUDFValues(iUser)
        Try
            For Each udfVal In lstUDFVals
                ' A value the service refuses makes the save fail; the rest are still sent.
                If String.IsNullOrEmpty(udfVal.value) AndAlso udfVal.ID > 0 Then
                    If Not g_cXPEAPIService.DeleteDataObject(ApplicationDataTypes.USER_UDFS, udfVal.ID, sErr) Then bSuccess = False
                ElseIf String.IsNullOrEmpty(udfVal.value) Then
                    ' GetUDFValues already drops empty values that have no stored row, so this
                    ' branch only guards.
                    Continue For
                Else
                    If Not g_cXPEAPIService.UpdateOrCreateDataObject(udfVal, sErr) Then bSuccess = False
                End If
            Next

        Catch ex As Exception
            sErr = ex.Message
            bSuccess = False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Clears the panels first so fields the person has no row for show empty, then loads the
    ''' person's undeleted rows by m_ID. Rows returned are applied even when an exception was caught
    ''' later. The result is True when FindDataObjects returned without throwing.
    ''' </summary>
    Private Function FillUDFsForUser(ByRef sErr As String) As Boolean
        Dim bSuccess = False
        Dim lstUDFVals As List(Of BaseData) = Nothing
        ClearUDFValues()
        Try
            ' m_ID is joined straight into the filter text, so it must be the ID of the loaded
            ' person.
            lstUDFVals = g_cXPEAPIService.FindDataObjects(ApplicationDataTypes.USER_UDFS, " WHERE deleted_at IS NULL AND user_id =" & m_ID,
                                                          -1, 0, "", sErr, "")

            bSuccess = True
        Catch ex As Exception
            sErr = ex.Message
            bSuccess = False
        End Try
        If lstUDFVals IsNot Nothing Then
            ' Each returned item is cast to UsersUDFsData.
            For Each udfValue As UsersUDFsData In lstUDFVals
                SetUDFValue(udfValue)
            Next
        End If

        Return bSuccess
    End Function

    Private Sub btnViewEmpHistory_Click(sender As Object, e As EventArgs) Handles btnViewEmpHistory.Click
    End Sub

    ''' <summary>
    ''' Asks for a company name, creates the company through the service and, on success, adds it to
    ''' cboCompany and selects it.
    ''' </summary>
    Private Sub btnAddCompany_Click(sender As Object, e As EventArgs) Handles btnAddCompany.Click
        Dim result As DialogResult = Windows.Forms.DialogResult.Cancel
        Dim sCompany = "Enter Company Name"
        Dim sNewCompany = frmInputBox.ShowInputForm(sCompany, False, "", "", result, 312, 127, 0, -1)
        If result And Not String.IsNullOrWhiteSpace(sNewCompany) Then
            'do the add
            Dim bRes = False
            Dim sErr = ""
            Try
                Dim newComp = New CompanyData With {
                    .name = sNewCompany
                }
                ' The combo gets the same object that was sent, so it holds whatever the service
                ' call set on it.
                bRes = g_cXPEAPIService.UpdateOrCreateDataObject(newComp, sErr)
                If bRes Then
                    cboCompany.Items.Add(newComp)
                    cboCompany.SelectedItem = newComp
                    cboCompany.Focus()
                End If
            Catch ex As Exception
                bRes = False
            End Try
            If Not bRes Then
                MsgBox("Error Adding Company: " & sErr)
            End If
        End If
    End Sub
#End Region

#Region "Calendar for UDF"
    ''' <summary>
    ''' Opens the shared calendar at the clicked date box's Location and remembers the box in
    ''' m_sender for the DateSelected handler.
    ''' </summary>
    Public Sub ShowUDFDateTimePicker(sender As Object, e As EventArgs)
        monthCalUserUDF.Location = CType(sender.location, Point)
        m_sender = sender
        monthCalUserUDF.Show()
        ' The calendar sits behind the UDF panel in the designer's order.
        monthCalUserUDF.BringToFront()
    End Sub

    Private Sub monthCalUserUDF_DateSelected(sender As Object, e As DateRangeEventArgs) Handles monthCalUserUDF.DateSelected
        monthCalUserUDF.Hide()
        If m_sender IsNot Nothing Then
            ' The invariant culture gives a four-digit year, two-digit month and two-digit day
            ' joined by hyphens, whatever the machine's locale. Setting Text fires the box's
            ' TextChanged handler, which marks the record dirty.
            m_sender.Text = monthCalUserUDF.SelectionStart.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If
    End Sub

    ''' <summary>
    ''' The calendar closes on mouse leave or on any key release without writing a value.
    ''' </summary>
    Private Sub monthCalUserUDF_MouseLeave(sender As Object, e As EventArgs) Handles monthCalUserUDF.MouseLeave, monthCalUserUDF.KeyUp
        monthCalUserUDF.Hide()
    End Sub
#End Region

#Region "Printer and Camera"

    Private Sub ClearPrintSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearPrintSettingsToolStripMenuItem.Click
        ' An empty string is stored in place of the serialized page settings.
        My.Settings.SerializedPrinterSettings = ""
        My.Settings.Save()
        MsgBox("Printer Settings Cleared. You will be prompted next time you try to print a badge.")
    End Sub

    Private Sub SetPrinterSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPrinterSettingsToolStripMenuItem.Click
        Dim pd As PrintDialog = New PrintDialog()
        If pd.ShowDialog() = DialogResult.OK Then
            ' Only on OK are the chosen printer's default page settings serialized through bp and
            ' saved.
            My.Settings.SerializedPrinterSettings = bp.SerializePrintObject(Of System.Drawing.Printing.PageSettings)(pd.PrinterSettings.DefaultPageSettings)
            My.Settings.Save()
        End If
    End Sub

    Private Sub CaptureNewImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CaptureNewImageToolStripMenuItem.Click
        CaptureImageSetup()
    End Sub

    Private Sub SetUpCameraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetUpCameraToolStripMenuItem.Click
        ' The camera setup form works on the application's settings object; it is disposed after
        ' the modal dialog closes because ShowDialog does not dispose a form on close.
        Dim cfrm As frmCameraSetup = New frmCameraSetup(My.Settings)
        cfrm.ShowDialog()
        cfrm.Dispose()
    End Sub
#End Region

End Class
