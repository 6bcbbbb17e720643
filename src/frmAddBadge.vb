Imports Ralvaria.Forms

Namespace Global.XPressEntryForms

    ''' <summary>Asks for a new badge's number, type, facility code, dates and data fields.</summary>
    Public Class frmAddBadge
        Inherits Form

        ''' <summary>
        ''' Each of the three data-field boxes is shown only when its BShowBDF setting is on, but
        ''' all three are read back on OK. A box never shown keeps its empty text.
        ''' </summary>
        Friend txtBadgeNo As New TextBox
        Friend cboBadgeType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Friend nudFacilityCode As New NumericUpDown With {.Maximum = 99999}
        Friend dtpActivation As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
        Friend dtpExpiration As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
        Friend txtBDF As TextBox() = {New TextBox, New TextBox, New TextBox}
        Friend btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private m_Settings As cSettingsVariables
        Private m_dtBadgeTypes As DataTable
        Private m_iTop As Integer = 10

        Public Sub New(settings As cSettingsVariables)
            ' A missing settings object is replaced with a default one, so the BShowBDF and
            ' BDFWithType reads in AddBadge need no null checks.
            m_Settings = If(settings, New cSettingsVariables)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.Manual
            ' The handler is attached before AddBadge fills the combo. Choosing the default type
            ' inside that loop already runs it and fills in the facility code.
            AddHandler cboBadgeType.SelectedIndexChanged, AddressOf cboBadgeType_SelectedIndexChanged
        End Sub

        ''' <summary>Places a labelled control on the next row of the dialog.</summary>
        Private Sub AddRow(sLabel As String, ctl As Control)
            Controls.Add(New Label With {.Text = sLabel, .Bounds = New Rectangle(10, m_iTop + 3, 115, 20)})
            ctl.SetBounds(130, m_iTop, 180, 24)
            Controls.Add(ctl)
            ' Rows are 30 pixels apart, so m_iTop always holds the top of the next free row. With
            ' five rows it goes from 10 to 160.
            m_iTop += 30
        End Sub

        ''' <summary>
        ''' Shows the dialog at location; on OK the badge gets what was entered. Date.MinValue dates
        ''' start at today and 1 Jan 2030; the expiration date is asked only with bUseExpiration.
        ''' </summary>
        Public Function AddBadge(ByRef badge As BadgeData, iDefaultBadgeTypeID As Integer, bUseExpiration As Boolean, location As Point, sTitle As String,
                                 dtBadgeTypes As DataTable, dtActivation As Date, dtExpiration As Date) As DialogResult
            Text = sTitle
            Me.Location = location
            ' This must be set before the badge types are added. Setting SelectedIndex in the loop
            ' raises the handler, which reads m_dtBadgeTypes.
            m_dtBadgeTypes = dtBadgeTypes
            txtBadgeNo.Text = badge.badge_no
            AddRow("Badge Number", txtBadgeNo)
            For Each r As DataRow In dtBadgeTypes.Rows
                cboBadgeType.Items.Add(New ItemWithID(CStr(r("name")), CInt(r("id"))))
                ' Items are added in the table's row order, so a combo index is also a row index
                ' into m_dtBadgeTypes. The type-change handler relies on that.
                If CInt(r("id")) = iDefaultBadgeTypeID Then cboBadgeType.SelectedIndex = cboBadgeType.Items.Count - 1
            Next
            AddRow("Badge Type", cboBadgeType)
            AddRow("Facility Code", nudFacilityCode)
            dtpActivation.Value = If(dtActivation = Date.MinValue, Date.Today, dtActivation)
            AddRow("Activation", dtpActivation)
            dtpExpiration.Value = If(dtExpiration = Date.MinValue, New Date(2030, 1, 1), dtExpiration)
            ' The picker's value is set even when it is not shown. Its result is only used when
            ' bUseExpiration is on.
            If bUseExpiration Then AddRow("Expiration", dtpExpiration)
            Dim bShow = {m_Settings.BShowBDF1, m_Settings.BShowBDF2, m_Settings.BShowBDF3}
            Dim sNames = {m_Settings.BDFWithType1, m_Settings.BDFWithType2, m_Settings.BDFWithType3}
            For i = 0 To 2
                ' The row's caption is the name part that UDFWithType takes from the BDFWithType
                ' setting.
                If bShow(i) Then AddRow(New UDFWithType(sNames(i)).sName, txtBDF(i))
            Next
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            btnOK.SetBounds(150, m_iTop + 5, 75, 25)
            btnCancel.SetBounds(235, m_iTop + 5, 75, 25)
            Controls.AddRange({btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            ' The height leaves room for the buttons at m_iTop + 5, 25 pixels tall, plus a margin.
            ' With m_iTop at 160 the client area is 320 x 200.
            ClientSize = New Size(320, m_iTop + 40)

            ' The dialog is modal. The badge is only written after it closes, and only on OK, so
            ' Cancel leaves the caller's badge untouched.
            Dim result = ShowDialog()
            If result = DialogResult.OK Then
                badge.badge_no = txtBadgeNo.Text.Trim()
                badge.badge_type_id = ItemWithID.GetComboIDValue(cboBadgeType, -1)
                badge.facility_code = CInt(nudFacilityCode.Value)
                ' Only the date part is kept, so the time a picker may hold is dropped.
                badge.activation_date = dtpActivation.Value.Date
                ' The cast keeps the If typed as Date?. Without it, Nothing would become
                ' Date.MinValue instead of no date. Without expiration, any earlier expiration
                ' date is cleared.
                badge.expiration_date = If(bUseExpiration, dtpExpiration.Value.Date, CType(Nothing, Date?))
                badge.badge_field_data_1 = txtBDF(0).Text
                badge.badge_field_data_2 = txtBDF(1).Text
                badge.badge_field_data_3 = txtBDF(2).Text
            End If
            Return result
        End Function

        ''' <summary>A badge type that uses a default facility code puts it in the facility code box.</summary>
        Private Sub cboBadgeType_SelectedIndexChanged(sender As Object, e As EventArgs)
            Dim r = m_dtBadgeTypes.Rows(cboBadgeType.SelectedIndex)
            ' The default code is applied only when the type uses one and it is above 0. Otherwise
            ' the facility code box keeps whatever it had.
            If CBool(r("uses_default_facility_code")) AndAlso CInt(r("default_facility_code")) > 0 Then nudFacilityCode.Value = CInt(r("default_facility_code"))
        End Sub
    End Class

End Namespace
