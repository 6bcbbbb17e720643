Imports System.IO
Imports System.Reflection
Imports XPressEntryAPIServiceInterface

''' <summary>The Enroll pages through frmHostUsers and its editor, then the rules they rest on.</summary>
Public Class EnrollTests
    Implements IDisposable

    ''' <summary>
    ''' A new environment for each test; host and ed are set by Page.
    ''' </summary>
    Private ReadOnly env As New TestEnvironment
    Private host As frmHostUsers
    Private ed As frmEnroll

    ''' <summary>Staff (badge layout 1) and Contractor profiles, UDFs (the date one for profiles 2, 5), Jane with badge 1001, Al.</summary>
    Private Const SEED As String =
        "INSERT INTO badge_layouts (name, fields, picture_x, picture_y, picture_w, picture_h) VALUES ('Card', 'first_name,120,20', 10, 10, 100, 130);" &
        "INSERT INTO user_profiles (name, is_default, badge_layout_id) VALUES ('Staff', 1, 1), ('Contractor', 0, -1);" &
        "INSERT INTO companies (name) VALUES ('Acme'), ('Globex');" &
        "INSERT INTO badge_types (name, uses_default_facility_code, default_facility_code) VALUES ('Prox', 1, 42);" &
        "INSERT INTO access_groups (name) VALUES ('All doors'); INSERT INTO zones (name) VALUES ('North'), ('South');" &
        "INSERT INTO udfs (name, udf_type, show_status, user_profile_ids) VALUES ('Escort', 0, 0, ''), ('Vehicle', 1, 1, ''), ('Induction', 2, 0, '2,5');" &
        "INSERT INTO users (first_name, last_name, employee_no, user_profile_id, company_id) VALUES ('Jane', 'Doe', 'E100', 1, 1), ('Al', 'Brown', 'E200', 2, 2);" &
        "INSERT INTO badges (badge_no, activation_date, expiration_date, badge_type_id, user_id) VALUES ('1001', '2024-01-01', '2030-01-01', 1, 1);"

    ''' <summary>
    ''' The client's default user settings. The constructor resets them so a printer, camera or
    ''' last-added choice stored by an earlier test does not change this one.
    ''' </summary>
    Private ReadOnly Settings As XPressEntryClient.My.MySettings = XPressEntryClient.My.MySettings.Default

    Public Sub New()
        Settings.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        env.Dispose()
    End Sub

    ''' <summary>Signs in on the seeded database (plus sSql) on the Enroll page.</summary>
    Private Sub OpenEnroll(Optional sSql As String = "")
        ' The seed and sSql run as one batch before the first login, so sSql can refer to the
        ' seeded ids: user 1 is Jane, user 2 is Al, badge layout 1, and profiles 1 (Staff) and 2
        ' (Contractor).
        XPEDatabase.Exec(SEED & sSql)
        env.ReadyFirstLogin()
        env.LogIn("admin", "Secret1!")
        Page(GUARD_PAGES.HOSTED_ENROLL)
    End Sub

    ''' <summary>Opens a page as the Switch View menu does and takes its list and editor.</summary>
    Private Sub Page(gp As GUARD_PAGES)
        ' Opens the page as the menu does. The registered host form gives access to its record
        ' list, and its child form is the editor the tests drive.
        modGuard.ShowForm(gp)
        host = CType(modGuard.GetExistingForm(gp), frmHostUsers)
        ed = CType(host.GetChildForm(), frmEnroll)
    End Sub

    Private Sub AddUser(sFirst As String, sLast As String, Optional sBadgeNo As String = "")
        ed.btnAdd.PerformClick()
        ed.txtFirstName.Text = sFirst
        ed.txtLastName.Text = sLast
        ed.txtBadgeNumber.Text = sBadgeNo
        ' Filling the fields between Add and Save follows the order a user would take.
        ed.btnSave.PerformClick()
    End Sub

    Private Function Names() As String()
        ' Each list item's ToString is the "Last, First" text the assertions compare.
        Return host.lstRecords.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
    End Function

    Private Sub SelectUser(sName As String)
        ' Clearing the selection first makes selecting the same user again still change the index,
        ' so the editor reloads. A name that is not in the list gives index -1, which leaves
        ' nothing selected.
        host.lstRecords.SelectedIndex = -1
        host.lstRecords.SelectedIndex = Array.IndexOf(Names(), sName)
    End Sub

    Private Function Udf(sName As String) As Control
        ' Finds the UDF's panel by the UDFData in its Tag; Single throws unless exactly one panel
        ' carries that name.
        Return ed.flpUDF.Controls.Cast(Of Control).Single(Function(c) TypeOf c.Tag Is UDFData AndAlso CType(c.Tag, UDFData).name = sName)
    End Function

    Private Function Column(sSql As String, ParamArray args As Object()) As String()
        ' Returns the first column of each row as a string. CStr throws on DBNull, so callers wrap
        ' nullable columns in IFNULL.
        Return env.Sql(sSql, args).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    ''' <summary>Calls the handler the window wires to a key, mouse or calendar event.</summary>
    Private Shared Sub Raise(o As Object, sMethod As String, ParamArray args As Object())
        Dim t = o.GetType()
        ' GetMethod with NonPublic does not return private methods declared on a base class, so
        ' the loop climbs the base types until it finds the handler. A name that exists nowhere
        ' ends with t as Nothing and an exception.
        Do While t.GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            t = t.BaseType
        Loop
        t.GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    Private Shared Function Png(w As Integer, h As Integer, c As Color) As Byte()
        ' Builds the bytes of a PNG of size w by h filled with one colour, to use as seeded or
        ' camera pictures.
        Using bmp As New Bitmap(w, h), g = Graphics.FromImage(bmp), ms As New MemoryStream
            g.Clear(c)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>Fills the Add Badge dialog with the number, the first badge type and an expiration date.</summary>
    Private Shared Function AddBadgeAnswer(sBadgeNo As String, Optional dtExpiration As Date = #1/1/2030#) As Action(Of Form)
        ' Returns the action a ModalAnswerer runs on the Add Badge dialog. Index 0 is Prox, the
        ' only badge type in SEED.
        Return Sub(f)
                   Dim dlg = CType(f, frmAddBadge)
                   dlg.txtBadgeNo.Text = sBadgeNo
                   dlg.cboBadgeType.SelectedIndex = 0
                   dlg.dtpExpiration.Value = dtExpiration
                   dlg.btnOK.PerformClick()
               End Sub
    End Function

    Private Sub AddBadgeAndSave(sUser As String, sBadgeNo As String)
        SelectUser(sUser)
        ' The answerer fills the dialog that Add Badge opens, and the Save afterwards stores the
        ' new badge with the user.
        Using New ModalAnswerer(AddBadgeAnswer(sBadgeNo))
            ed.btnAddUserBadge.PerformClick()
        End Using
        ed.btnSave.PerformClick()
    End Sub

    <Fact>
    Public Sub TheListShowsLastFirstAndSearches()
        OpenEnroll()
        Assert.Equal({"Brown, Al", "Doe, Jane"}, Names())
        ' The search matches the employee number ("e10" finds E100), the first name ("jan") and
        ' the last name ("row" finds Brown), regardless of case.
        For Each sFind In {"e10", "jan", "row"}
            host.txtSearch.Text = sFind
            host.btnSearchGo.PerformClick()
            Assert.Equal({If(sFind = "row", "Brown, Al", "Doe, Jane")}, Names())
        Next
        host.txtSearch.Text = "Al"
        ' Calls the search box's KeyPress handler with Enter, which runs the same search as the Go
        ' button.
        Raise(host, "txtSearch_KeyPress", host.txtSearch, New KeyPressEventArgs(ChrW(Keys.Enter)))
        Assert.Equal({"Brown, Al"}, Names())
        host.btnSearchClr.PerformClick()
        ' Clear puts back the placeholder text and the full list.
        Assert.Equal("Search", host.txtSearch.Text)
        Assert.Equal(2, Names().Length)
    End Sub

    <Fact>
    Public Sub SelectingAUserFillsTheEditorAndAnEditLocksTheList()
        ' picture_id 1 is the picture inserted on the next line; UDF 2 is Vehicle, with value 'Red
        ' van' and status 'Parked'.
        OpenEnroll("UPDATE users SET telephone = '555-0100', picture_id = 1 WHERE id = 1;" &
                   "INSERT INTO users_udfs (udf_id, user_id, value, status) VALUES (2, 1, 'Red van', 'Parked');")
        XPEDatabase.Exec("INSERT INTO pictures (picture) VALUES (@p0)", Png(40, 30, Color.Red))
        ' Checks the layout: the first-name box ends before the middle-initial box begins.
        Assert.True(ed.txtFirstName.Right < ed.txtMI.Left)
        SelectUser("Doe, Jane")
        Assert.Equal({"Jane", "Doe", "Acme", "E100", "Staff", "555-0100"},
                     {ed.txtFirstName.Text, ed.txtLastName.Text, ed.cboCompany.Text, ed.txtEmployeeNo.Text, ed.cboUserProfiles.Text, ed.txtPhone.Text})
        Assert.Equal("1001", ed.dgvBadges.Rows(0).Cells("colBadges").Value)
        Assert.Equal(New Size(40, 30), ed.picEmp.Image.Size)
        ' Vehicle shows its status, so its panel holds two text boxes, status first and value
        ' second.
        Assert.Equal({"Parked", "Red van"}, Udf("Vehicle").Controls.OfType(Of TextBox).Select(Function(t) t.Text))
        Assert.True(host.SplitContainer1.Panel1.Enabled)
        ed.txtPhone.Text = "555-0199"
        ' The first edit disables the record list until the change is saved or cancelled.
        Assert.False(host.SplitContainer1.Panel1.Enabled)
        Assert.Equal("UPDATING USER", ed.lblInstruction.Text)
    End Sub

    <Fact>
    Public Sub AddAppliesTheDefaultsAndSaveStoresItAll()
        With Settings
            ' Add takes its defaults from these stored choices: profile 2 (Contractor), company 2
            ' (Globex) and access group 1.
            .LastUserProfileAdded = 2
            .LastCompanyAdded = 2
            .LastAccessGroupAdded = 1
        End With
        ' AutoIncrementBadge makes the new number 1002, following the existing 1001.
        ' IDefaultBadgeType picks Prox.
        OpenEnroll("UPDATE settings SET AutoIncrementBadge = 1, IDefaultBadgeType = 1;")
        SelectUser("Doe, Jane")
        ed.btnAdd.PerformClick()
        Assert.Equal({"1002", "Prox", "Contractor", "Globex", "All doors", "ADDING USER"},
                     {ed.txtBadgeNumber.Text, ed.cboBadgeType.Text, ed.cboUserProfiles.Text, ed.cboCompany.Text, ed.cboAccessGroup.Text, ed.lblInstruction.Text})
        ed.tcEnroll.SelectedTab = ed.tabMisc
        ' Induction lists profiles 2 and 5, so it shows for the Contractor default.
        Assert.True(Udf("Induction").Visible)
        ed.txtFirstName.Text = "Amy"
        ed.txtLastName.Text = "Zulu"
        ' Item 1 is South, stored as zone 2 below.
        ed.clbZones.SetItemChecked(1, True)
        Udf("Vehicle").Controls.OfType(Of TextBox).Last().Text = "Bike"
        ed.btnSave.PerformClick()

        Dim u = env.Sql("SELECT * FROM users WHERE last_name = 'Zulu'").Rows(0)
        Assert.Equal("2 2", u("company_id") & " " & u("user_profile_id"))
        Dim b = env.Sql("SELECT * FROM badges WHERE badge_no = '1002'").Rows(0)
        ' Facility code 42 comes from Prox's default, because that badge type uses its default
        ' facility code.
        Assert.Equal(u("id") & " 42 1", b("user_id") & " " & b("facility_code") & " " & b("badge_type_id"))
        Assert.Equal({Date.Today, #1/1/2030#}, {CDate(b("activation_date")), CDate(b("expiration_date"))})
        Assert.Equal({"1"}, Column("SELECT group_id FROM group_users WHERE user_id = @p0", u("id")))
        Assert.Equal({"2"}, Column("SELECT zone_id FROM user_zones WHERE user_id = @p0", u("id")))
        ' The Escort checkbox was left alone but is still stored as "0". Induction's empty date
        ' stores no row.
        Assert.Equal({"0", "Bike"}, Column("SELECT value FROM users_udfs WHERE user_id = @p0 ORDER BY udf_id", u("id")))
        Assert.Equal("Zulu, Amy", host.lstRecords.SelectedItem.ToString())
        ' After the save the new user is selected in the list and the editor is back in selecting
        ' mode.
        Assert.Equal({"Amy", "SELECTING USER"}, {ed.txtFirstName.Text, ed.lblInstruction.Text})
    End Sub

    <Fact>
    Public Sub SaveUpdatesTheUserAndCancelReloadsIt()
        OpenEnroll()
        SelectUser("Doe, Jane")
        ed.txtLastName.Text = "Dough"
        ed.btnSave.PerformClick()
        Assert.Equal({"Dough"}, Column("SELECT last_name FROM users WHERE id = 1"))
        ' The list shows the new last name as soon as the save completes.
        Assert.Equal({"Brown, Al", "Dough, Jane"}, Names())
        Assert.Equal({"Dough", "SELECTING USER"}, {ed.txtLastName.Text, ed.lblInstruction.Text})
        ed.txtFirstName.Text = "Janet"
        ' Cancel drops the unsaved first name, reloads the stored user and unlocks the list.
        ed.btnCancel.PerformClick()
        Assert.Equal({"Jane", "SELECTING USER"}, {ed.txtFirstName.Text, ed.lblInstruction.Text})
        Assert.True(host.SplitContainer1.Panel1.Enabled)
        Assert.Equal({"Jane"}, Column("SELECT first_name FROM users WHERE id = 1"))
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstAndDeletesTheUserWithAllItsBadges()
        OpenEnroll("INSERT INTO badges (badge_no, user_id) VALUES ('1002', 1);")
        ' Replies are used in order. Yes answers Jane's dependent-records prompt (she has two
        ' badges), and No answers the plain prompt for Al, so Al is kept.
        Using answers As New ModalAnswerer(ModalAnswerer.Reply(DialogResult.Yes), ModalAnswerer.Reply(DialogResult.No))
            SelectUser("Doe, Jane")
            ed.btnDelete.PerformClick()
            ' After the delete the editor moves to the remaining user.
            Assert.Equal({"Al", "SELECTING USER"}, {ed.txtFirstName.Text, ed.lblInstruction.Text})
            ed.btnDelete.PerformClick()
            Assert.Equal({"This record has dependent records. Are you sure you want to delete it?", "Are you sure you would like to delete this user?"}, answers.Texts)
        End Using
        Assert.Equal({"Brown, Al"}, Names())
        Assert.Equal({"2"}, Column("SELECT id FROM users WHERE deleted_at IS NULL"))
        ' Jane's badges are soft-deleted with her; every seeded badge was hers.
        Assert.Empty(Column("SELECT id FROM badges WHERE deleted_at IS NULL"))
    End Sub

    <Fact>
    Public Sub BadgesAddedRemovedOrEditedInTheGridAreSavedWithTheUser()
        OpenEnroll("INSERT INTO badges (badge_no, user_id) VALUES ('1002', 1);")
        SelectUser("Doe, Jane")
        Using New ModalAnswerer(AddBadgeAnswer("2002"), AddBadgeAnswer("2003"))
            ed.btnAddUserBadge.PerformClick()
            ed.btnAddUserBadge.PerformClick()
        End Using
        ' Grid rows are 1001, 1002, 2002 and 2003, so row 3 is 2003.
        ed.dgvBadges.Rows(3).Cells("colBDF1").Value = "Temp"
        ed.btnSave.PerformClick()
        ' The new badges get Jane's id and Prox's facility code 42; only 2003 carries the grid
        ' edit.
        Assert.Equal({"2002 1 42 ", "2003 1 42 Temp"}, Column("SELECT badge_no || ' ' || user_id || ' ' || facility_code || ' ' || IFNULL(badge_field_data_1, '') FROM badges WHERE badge_no > '2' ORDER BY id"))
        ed.dgvBadges.Rows(0).Cells("colBDF1").Value = "Sales"
        ed.dgvBadges.Rows(1).Cells("colBDF1").Value = "Ops"
        ' The current cell picks badge 2002 for removal, and Yes confirms it.
        ed.dgvBadges.CurrentCell = ed.dgvBadges.Rows(2).Cells("colBadges")
        Using New ModalAnswerer(ModalAnswerer.Reply(DialogResult.Yes))
            ed.btnRemoveUserBadge.PerformClick()
        End Using
        Assert.Equal(3, ed.dgvBadges.Rows.Count)
        ed.btnSave.PerformClick()
        ' The removed badge is soft-deleted on save, and the edits to the other rows are saved in
        ' the same pass.
        Assert.Equal({"1001 Sales", "1002 Ops", "2003 Temp"}, Column("SELECT badge_no || ' ' || IFNULL(badge_field_data_1, '') FROM badges WHERE deleted_at IS NULL ORDER BY id"))
    End Sub

    <Fact>
    Public Sub AddCompanyStoresAndSelectsTheNewCompanyAndCancelAddsNone()
        OpenEnroll()
        SelectUser("Doe, Jane")
        ' Types into the prompt's single text box. Setting DialogResult closes the modal form with
        ' that result.
        Dim typeIn = Function(s As String, r As DialogResult) New Action(Of Form)(Sub(f)
                                                                                     f.Controls.OfType(Of TextBox).Single().Text = s
                                                                                     f.DialogResult = r
                                                                                 End Sub)
        ' The second prompt is cancelled, so no "Nope" company is added and Initech stays
        ' selected.
        Using New ModalAnswerer(typeIn("Initech", DialogResult.OK), typeIn("Nope", DialogResult.Cancel))
            ed.btnAddCompany.PerformClick()
            ed.btnAddCompany.PerformClick()
        End Using
        Assert.Equal("Initech", ed.cboCompany.Text)
        Assert.Equal({"Acme", "Globex", "Initech"}, Column("SELECT name FROM companies ORDER BY id"))
    End Sub

    <Fact>
    Public Sub ASnappedAndCroppedPictureIsSavedAndShownAgain()
        ' XPE_CAMERA_DIR makes this folder the camera source; the assertion below expects the
        ' chosen camera to be the path of desk.png.
        Dim sCamDir = Directory.CreateDirectory(Path.Combine(env.Folder, "cam")).FullName
        File.WriteAllBytes(Path.Combine(sCamDir, "desk.png"), Png(64, 48, Color.Blue))
        Environment.SetEnvironmentVariable("XPE_CAMERA_DIR", sCamDir)
        OpenEnroll()
        SelectUser("Doe, Jane")
        Using New ModalAnswerer(Sub(f)
                                    CType(f, frmCameraSetup).cboCamera.SelectedIndex = 0
                                    CType(f, frmCameraSetup).btnOK.PerformClick()
                                End Sub)
            ed.SetUpCameraToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal(Path.Combine(sCamDir, "desk.png") & " 0", Settings.CameraToUse & " " & Settings.CameraSettingsToUse)
        ed.CaptureNewImageToolStripMenuItem.PerformClick()
        Dim sw = Stopwatch.StartNew()
        ' Waits up to 3 seconds for a preview frame, pumping messages while it waits.
        Do While ed.picVideoPreview.Image Is Nothing AndAlso sw.ElapsedMilliseconds < 3000
            Application.DoEvents()
        Loop
        Assert.Equal("Snap", ed.btnCapture.Text)
        ed.btnCapture.PerformClick()
        Assert.Equal(New Size(64, 48), ed.picEmp.Image.Size)
        ' A blue pixel shows the snapped picture came from desk.png.
        Assert.Equal(Color.Blue.ToArgb(), CType(ed.picEmp.Image, Bitmap).GetPixel(5, 5).ToArgb())

        Using New ModalAnswerer(Sub(f)
                                    ' The crop rectangle is set directly, so the 50 by 40 result
                                    ' follows from it.
                                    CType(f, frmCropImage).m_rcCrop = New Rectangle(10, 10, 50, 40)
                                    CType(f, frmCropImage).btnOK.PerformClick()
                                End Sub)
            ed.btnPicCrop.PerformClick()
        End Using
        Assert.Equal(New Size(50, 40), ed.picEmp.Image.Size)
        Raise(ed, "picEmp_DoubleClick", ed.picEmp, EventArgs.Empty)
        Assert.Equal("Copied to clipboard", ed.txtDataCopy.Text)
        ed.btnSave.PerformClick()
        ' SQLite returns 1 when picture_size equals the picture's length and the thumbnail and
        ' tiny images are both non-empty.
        Assert.Equal({"1"}, Column("SELECT picture_size = length(picture) AND length(thumbnail) AND length(tiny) FROM pictures WHERE id = (SELECT picture_id FROM users WHERE id = 1)"))
        SelectUser("Doe, Jane")
        Assert.Equal(New Size(50, 40), ed.picEmp.Image.Size)
    End Sub

    ''' <summary>
    ''' The folder where the cups-pdf printer writes its files.
    ''' </summary>
    Private Shared ReadOnly PdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    Private Shared Function Pdfs() As Integer
        Return If(Directory.Exists(PdfFolder), Directory.GetFiles(PdfFolder).Length, 0)
    End Function

    ''' <summary>Waits for the cups-pdf printer to write the iCount-th PDF.</summary>
    Private Shared Function PdfsReach(iCount As Integer) As Boolean
        ' Checks every 100 ms for up to 20 seconds. The final test is repeated after the loop, so
        ' a file that arrives at the limit still counts.
        Dim sw = Stopwatch.StartNew()
        Do Until Pdfs() >= iCount OrElse sw.ElapsedMilliseconds > 20000
            Threading.Thread.Sleep(100)
        Loop
        Return Pdfs() >= iCount
    End Function

    <Fact>
    Public Sub PrintUsesTheProfileLayoutAndTheStoredPrinter()
        ' If no "PDF" printer exists, starts CUPS, adds a cups-pdf queue named PDF and makes it
        ' the default.
        If Not Printing.PrinterSettings.InstalledPrinters.Cast(Of String).Contains("PDF") Then
            Process.Start("cupsd").WaitForExit()
            Process.Start("lpadmin", "-p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd").WaitForExit()
            Process.Start("lpadmin", "-d PDF").WaitForExit()
        End If
        Dim iPdfs = Pdfs()
        OpenEnroll("UPDATE settings SET AutoPrintOnEnroll = 1;")
        Dim ok = ModalAnswerer.Reply(DialogResult.OK)
        Using answers As New ModalAnswerer(ok, ok, ok)
            SelectUser("Doe, Jane")
            ed.dgvBadges.Rows(0).Selected = True
            ed.btnPrintBadge.PerformClick()
            ' The first print stores the chosen printer, serialized with its name followed by a
            ' tab.
            Assert.StartsWith("PDF" & vbTab, Settings.SerializedPrinterSettings)
            Assert.True(PdfsReach(iPdfs + 1))
            ' The final list records no second "Print" text, so this print reuses the stored
            ' settings.
            ed.btnPrintBadge.PerformClick()
            Assert.True(PdfsReach(iPdfs + 2))
            ed.ClearPrintSettingsToolStripMenuItem.PerformClick()
            Assert.Equal("", Settings.SerializedPrinterSettings)
            ed.SetPrinterSettingsToolStripMenuItem.PerformClick()
            Assert.StartsWith("PDF" & vbTab, Settings.SerializedPrinterSettings)
            ' AutoPrintOnEnroll prints the new user's badge when the user is saved, which writes
            ' the third PDF.
            AddUser("Amy", "Zulu", "7007")
            Assert.True(PdfsReach(iPdfs + 3))
            SelectUser("Brown, Al")
            ' Al's Contractor profile has badge layout -1, which produces the last message.
            ed.btnPrintBadge.PerformClick()
            Assert.Equal({"Print", "Printer Settings Cleared. You will be prompted next time you try to print a badge.", "Print",
                          "No badge layout is assigned to this user profile.  Please set layout to user profile on server."}, answers.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub UdfFieldsAreBuiltAndTheirValuesSavedAndLoaded()
        OpenEnroll()
        ' The Misc tab is shown first because a control reports Visible only while its parents are
        ' visible.
        ed.tcEnroll.SelectedTab = ed.tabMisc
        SelectUser("Brown, Al")
        Assert.Equal({"Escort", "Status", "Vehicle", "Induction"}, {"Escort", "Vehicle", "Induction"}.SelectMany(
                     Function(s) Udf(s).Controls.Cast(Of Control).Where(Function(c) c.Visible AndAlso Not TypeOf c Is TextBox).Select(Function(c) c.Text)))
        CType(Udf("Escort").Controls(0), CheckBox).Checked = True
        Udf("Vehicle").Controls.OfType(Of TextBox).Last().Text = "Red van"
        Udf("Vehicle").Controls.OfType(Of TextBox).First().Text = "Parked"
        Dim dateBox = Udf("Induction").Controls.OfType(Of TextBox).Single()
        ' The handler brings the calendar to the front; child index 0 is the top of the z-order.
        ed.ShowUDFDateTimePicker(dateBox, EventArgs.Empty)
        Assert.True(ed.monthCalUserUDF.Visible AndAlso ed.tabMisc.Controls.GetChildIndex(ed.monthCalUserUDF) = 0)
        ed.monthCalUserUDF.SetDate(#5/6/2024#)
        Raise(ed, "monthCalUserUDF_DateSelected", ed.monthCalUserUDF, New DateRangeEventArgs(#5/6/2024#, #5/6/2024#))
        ' The picked date is written as yyyy-MM-dd.
        Assert.Equal("2024-05-06", dateBox.Text)
        ed.btnSave.PerformClick()
        ' Escort is stored as "1", Vehicle with its value and status, and Induction as its date
        ' with no status.
        Assert.Equal({"1 1 ", "2 Red van Parked", "3 2024-05-06 "}, Column("SELECT udf_id || ' ' || value || ' ' || IFNULL(status, '') FROM users_udfs WHERE user_id = 2 ORDER BY udf_id"))
        SelectUser("Brown, Al")
        Assert.True(CType(Udf("Escort").Controls(0), CheckBox).Checked)
        Assert.Equal({"Parked", "Red van", "2024-05-06"}, Udf("Vehicle").Controls.OfType(Of TextBox).Concat(Udf("Induction").Controls.OfType(Of TextBox)).Select(Function(t) t.Text))
        ed.txtPhone.Text = "555"
        ed.btnSave.PerformClick()
        ' Saving Al again with unchanged UDFs keeps the Vehicle value.
        Assert.Equal({"Red van"}, Column("SELECT value FROM users_udfs WHERE user_id = 2 AND udf_id = 2"))
        SelectUser("Doe, Jane")
        Assert.False(CType(Udf("Escort").Controls(0), CheckBox).Checked)
        ed.txtPhone.Text = "555"
        ed.btnSave.PerformClick()
        ' Jane's unchecked Escort gains a row only on her save, after Al's existing row.
        Assert.Equal({"2", "1"}, Column("SELECT user_id FROM users_udfs WHERE udf_id = 1 ORDER BY id"))
    End Sub

    <Fact>
    Public Sub EduEnrollFiltersByProfileAndBluvisionEnrollAdds()
        OpenEnroll("INSERT INTO user_profiles (name, can_login_handheld) VALUES ('Handheld', 1);")
        Page(GUARD_PAGES.EDU_ENROLL)
        Assert.IsType(Of frmEducationEnroll)(ed)
        ' The Handheld profile is left out of this page's filter list.
        Assert.Equal({"""None""", "Staff", "Contractor"}, host.cboUserProfiles.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        ' Index 2 is Contractor. The later search for "Doe" stays inside that profile and so finds
        ' nobody.
        host.cboUserProfiles.SelectedIndex = 2
        Assert.Equal({"Brown, Al"}, Names())
        host.txtSearch.Text = "Doe"
        host.btnSearchGo.PerformClick()
        Assert.Empty(Names())
        host.cboUserProfiles.SelectedIndex = 1
        Assert.Equal({"Doe, Jane"}, Names())
        Page(GUARD_PAGES.BLUVISION_ENROLL)
        Assert.IsType(Of frmBluvisionEnroll)(ed)
        ' The Bluvision page hides the profile filter.
        Assert.False(host.pnlUserProfileSelection.Visible)
        AddUser("Amy", "Zulu")
        Assert.Equal("Zulu, Amy", host.lstRecords.SelectedItem.ToString())
        Assert.Equal({"Amy"}, Column("SELECT first_name FROM users WHERE last_name = 'Zulu'"))
    End Sub

    <Fact>
    Public Sub VisitorAddsVisitorsAndIssueBadgesIssuesBadges()
        OpenEnroll()
        Page(GUARD_PAGES.GUARD)
        ' The Guard page hosts the visitor editor.
        Assert.Equal({"frmGuard frmVisitor", "Visitor"}, {host.GetType().Name & " " & ed.GetType().Name, host.Text})
        AddUser("Vic", "Visitor")
        Assert.Equal("Visitor, Vic", host.lstRecords.SelectedItem.ToString())
        Page(GUARD_PAGES.ISSUE_BADGES)
        ' The Issue Badges page uses the same host type with the Enroll editor.
        Assert.Equal({"frmGuard frmEnroll", "Issue Badges"}, {host.GetType().Name & " " & ed.GetType().Name, host.Text})
        AddBadgeAndSave("Visitor, Vic", "8008")
        Assert.Equal({"Vic"}, Column("SELECT u.first_name FROM badges b JOIN users u ON u.id = b.user_id WHERE b.badge_no = '8008'"))
    End Sub

    <Fact>
    Public Sub Paging_GoesByThousandsAndToTheNewUsersPage()
        ' Adds 2,500 users with zero-padded last names L0001 to L2500, for 2,502 with Jane and Al.
        ' Brown and Doe sort first, so record 1001 is L0999 and record 2001 is L1999.
        OpenEnroll("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 2500) " &
                   "INSERT INTO users (first_name, last_name) SELECT 'F' || i, 'L' || substr('000' || i, -4) FROM n;")
        Dim nav = Function() host.ToolStripTextBoxCurrentRecord.Text & host.ToolStripNavLabel.Text & " " & Names()(0)
        Assert.Equal("1 to 1000 of 2502 Brown, Al", nav())
        Assert.False(host.ToolStripNavBack.Enabled)
        host.ToolStripNavNext.PerformClick()
        Assert.Equal("1001 to 2000 of 2502 L0999, F999", nav())
        host.ToolStripNavLast.PerformClick()
        Assert.Equal("2001 to 2502 of 2502 L1999, F1999", nav())
        ' The last page holds the remaining 502 records.
        Assert.Equal(502, Names().Length)
        Assert.False(host.ToolStripNavNext.Enabled)
        host.ToolStripNavBack.PerformClick()
        Assert.Equal("1001 to 2000 of 2502 L0999, F999", nav())
        host.ToolStripNavFirst.PerformClick()
        Assert.Equal("1 to 1000 of 2502 Brown, Al", nav())
        host.ToolStripTextBoxCurrentRecord.Text = "1500"
        ' Enter in the record box jumps to the page that holds record 1500.
        Raise(host, "ToolStripTextBoxCurrentRecord_KeyUp", host, New KeyEventArgs(Keys.Enter))
        Assert.Equal("1001 to 2000 of 2502 L0999, F999", nav())
        host.txtSearch.Text = "F"
        ' Search "F" matches only the 2,500 generated users, so page 2 starts with L1001.
        host.btnSearchGo.PerformClick()
        host.ToolStripNavNext.PerformClick()
        Assert.Equal("1001 to 2000 of 2500 L1001, F1001", nav())
        host.btnSearchClr.PerformClick()
        AddUser("Amy", "Zulu")
        ' Zulu sorts after every L name, so the list moves to the last page, now out of 2,503.
        Assert.Equal("2001 to 2503 of 2503 L1999, F1999", nav())
        Assert.Equal("Zulu, Amy", host.lstRecords.SelectedItem.ToString())
        ' Soft-deletes L2000 to L2500 and Zulu (501 plus 1), leaving 2,001 records, so the last
        ' page holds only L1999.
        XPEDatabase.Exec("UPDATE users SET deleted_at = datetime('now') WHERE last_name > 'L1999'")
        host.ToolStripNavLast.PerformClick()
        Assert.Equal("2001 to 2001 of 2001 L1999, F1999", nav())
        Using New ModalAnswerer(ModalAnswerer.Reply(DialogResult.Yes))
            ed.btnDelete.PerformClick()
        End Using
        ' Deleting L1999 leaves 2,000 records, and the list falls back to page 2, now the last
        ' page.
        Assert.Equal("1001 to 2000 of 2000 L0999, F999", nav())
    End Sub

    ''' <summary>Makes the service's database refuse the writes that sOn names ("INSERT ON users", ...).</summary>
    Private Sub Refuse(sOn As String)
        ' Only one trigger named refuse exists at a time. Each call replaces it, so only the
        ' writes that sOn names fail with "refused".
        XPEDatabase.Exec("DROP TRIGGER IF EXISTS refuse; CREATE TRIGGER refuse BEFORE " & sOn & " BEGIN SELECT RAISE(FAIL, 'refused'); END;")
    End Sub

    <Fact>
    Public Sub AnAddTheServiceRefusesIsReportedAndNothingIsSavedForAUserItDidNotSave()
        OpenEnroll()
        ed.tcEnroll.SelectedTab = ed.tabMisc
        Using answers As New ModalAnswerer()
            ed.btnAdd.PerformClick()
            ed.txtFirstName.Text = "Amy"
            ed.txtLastName.Text = "Zulu"
            Udf("Vehicle").Controls.OfType(Of TextBox).Last().Text = "Bike"
            Refuse("INSERT ON users")
            ' The user insert is refused, so no UDF value is written for the unsaved user.
            ed.btnSave.PerformClick()
            Assert.Empty(Column("SELECT value FROM users_udfs"))
            For Each sOn In {"INSERT ON users_udfs", "INSERT ON group_users", "INSERT ON user_zones"}
                ' The trigger now refuses only the named table. Each save leaves the editor in
                ' adding mode, and each refusal shows one message, four in all.
                Refuse(sOn)
                ed.cboAccessGroup.SelectedIndex = 0
                ed.clbZones.SetItemChecked(0, True)
                ed.btnSave.PerformClick()
                Assert.Equal("ADDING USER", ed.lblInstruction.Text)
            Next
            Assert.Equal(4, answers.Texts.Count)
            Assert.All(answers.Texts, Sub(t) Assert.Matches("(?s)^Failed to Save User: .*refused", t))
        End Using
    End Sub

    <Fact>
    Public Sub AnUpdateTheServiceRefusesIsReportedAndAFailedBadgeEditIsSavedNextTime()
        OpenEnroll("INSERT INTO badges (badge_no, user_id) VALUES ('1002', 1); UPDATE users SET picture_id = 1 WHERE id = 1;")
        XPEDatabase.Exec("INSERT INTO pictures (picture) VALUES (@p0)", Png(40, 30, Color.Red))
        SelectUser("Doe, Jane")
        Using answers As New ModalAnswerer()
            ed.dgvBadges.Rows(0).Cells("colBDF1").Value = "Sales"
            ed.dgvBadges.Rows(1).Cells("colBDF1").Value = "Ops"
            ' Only 1001's update is refused. 1002's edit is still saved, and 1001's pending edit
            ' is kept for the next save.
            Refuse("UPDATE ON badges WHEN NEW.badge_no = '1001'")
            ed.btnSave.PerformClick()
            Assert.Equal({"1001 ", "1002 Ops"}, Column("SELECT badge_no || ' ' || IFNULL(badge_field_data_1, '') FROM badges ORDER BY id"))
            Assert.Matches("(?s)^Failed to Save User: Failed to update badge 1001 .*refused", answers.Texts.Single())
            XPEDatabase.Exec("DROP TRIGGER refuse")
            ed.btnSave.PerformClick()
            Assert.Equal({"1001 Sales", "1002 Ops"}, Column("SELECT badge_no || ' ' || IFNULL(badge_field_data_1, '') FROM badges ORDER BY id"))
        End Using
        Refuse("UPDATE ON users WHEN NEW.picture_id IS NOT OLD.picture_id")
        Using answers As New ModalAnswerer(Sub(f)
                                               CType(f, frmCropImage).m_rcCrop = New Rectangle(5, 5, 20, 20)
                                               CType(f, frmCropImage).btnOK.PerformClick()
                                           End Sub)
            ed.btnPicCrop.PerformClick()
            ed.btnSave.PerformClick()
            ' Skip(1) passes over the crop dialog's own recorded text; the picture failure is
            ' reported before the user failure.
            Assert.Equal({"Failed to Save picture", "Failed to Save User"}, answers.Texts.Skip(1).Select(Function(t) t.Split(":"c)(0)))
        End Using
        ' The user keeps the old picture.
        Assert.Equal({"1"}, Column("SELECT picture_id FROM users WHERE id = 1"))
    End Sub

    <Fact>
    Public Sub ABadgeNumberInUseOrAnEmptyNameIsRefusedAndNewNumbersFollowTheSetting()
        OpenEnroll("INSERT INTO badges (badge_no, user_id, deleted_at) VALUES ('3003', 2, '2025-01-01'); UPDATE settings SET AutoGenerateDecimal = 1;")
        Dim ok = ModalAnswerer.Reply(DialogResult.OK)
        Using answers As New ModalAnswerer(ok, ok, AddBadgeAnswer("1001"))
            ed.btnAdd.PerformClick()
            Assert.Matches("^[1-9][0-9]{7}$", ed.txtBadgeNumber.Text)
            ed.txtLastName.Text = "Zulu"
            ed.txtBadgeNumber.Text = "1001"
            ' This save fails on two counts, the empty first name and the number in use; the next
            ' save fails on the number alone.
            ed.btnSave.PerformClick()
            ed.txtFirstName.Text = "Amy"
            ed.btnSave.PerformClick()
            ed.txtBadgeNumber.Text = "3003"
            ' 3003 belongs only to a deleted badge, so Amy is saved with it.
            ed.btnSave.PerformClick()
            SelectUser("Brown, Al")
            ' The Add Badge dialog offers 1001, which is refused as in use.
            ed.btnAddUserBadge.PerformClick()
            Assert.Equal({"Failed to Enroll User.  Please correct the following issues: First Name Empty" & vbCrLf & "Badge Number in use!",
                          "Failed to Enroll User.  Please correct the following issues: Badge Number in use!", "Add a Badge", "Badge Number in use!"}, answers.Texts)
        End Using
        Assert.Equal({"Zulu"}, Column("SELECT u.last_name FROM badges b JOIN users u ON u.id = b.user_id WHERE b.badge_no = '3003' AND b.deleted_at IS NULL"))
        XPEDatabase.Exec("UPDATE settings SET AutoGenerateDecimal = 0, AutoGenerateHex = 1")
        ed.btnAdd.PerformClick()
        ' With AutoGenerateHex, the new number is eight upper-case hex digits.
        Assert.Matches("^[0-9A-F]{8}$", ed.txtBadgeNumber.Text)
    End Sub

    <Fact>
    Public Sub ABadgeIsExpiredOnlyOnceItsExpirationDayHasPassed()
        OpenEnroll("UPDATE settings SET BUseExpirationDTP = 1;")
        SelectUser("Doe, Jane")
        Using New ModalAnswerer(AddBadgeAnswer("2001", Date.Today.AddDays(-1)), AddBadgeAnswer("2002", Date.Today))
            ed.btnAddUserBadge.PerformClick()
            ed.btnAddUserBadge.PerformClick()
        End Using
        ' Rows are 1001 (expires 2030), 2001 (expired yesterday) and 2002 (expires today). Only
        ' 2001 is marked, since a badge expiring today is still valid.
        Assert.Equal({"", "Expired", ""}, ed.dgvBadges.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("colInvalid").Value)))
    End Sub

    <Fact>
    Public Sub AClearedTextOrDateUdfValueIsDeleted()
        OpenEnroll("INSERT INTO users_udfs (udf_id, user_id, value) VALUES (2, 2, 'Van'), (3, 2, '2024-05-06');")
        ed.tcEnroll.SelectedTab = ed.tabMisc
        SelectUser("Brown, Al")
        For Each sName In {"Vehicle", "Induction"}
            Udf(sName).Controls.OfType(Of TextBox).Last().Text = ""
        Next
        ed.btnSave.PerformClick()
        ' Clearing the text and date values soft-deletes their rows instead of storing empty
        ' values.
        Assert.Empty(Column("SELECT value FROM users_udfs WHERE udf_id > 1 AND deleted_at IS NULL"))
    End Sub

    <Fact>
    Public Sub UdfFieldsShowOnlyForTheProfilesTheyList()
        ' Adds profiles 3, 4 and 5. Induction lists 2 and 5, so it shows for Temp and Contractor
        ' but not for Guest, or for Jane's Staff profile.
        OpenEnroll("INSERT INTO user_profiles (name) VALUES ('Guest'), ('Vendor'), ('Temp');")
        ed.tcEnroll.SelectedTab = ed.tabMisc
        SelectUser("Doe, Jane")
        Dim shown = Function() String.Join(" ", {"Escort", "Vehicle", "Induction"}.Select(Function(s) Udf(s).Visible))
        Assert.Equal("True True False", shown())
        For Each sProfile In {"Temp", "Guest", "Contractor"}
            ed.cboUserProfiles.SelectedItem = ed.cboUserProfiles.Items.Cast(Of UserProfileData).Single(Function(p) p.name = sProfile)
            Assert.Equal("True True " & (sProfile <> "Guest"), shown())
        Next
    End Sub
End Class
