Partial Class frmEnroll
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnroll))
        Me.txtDataCopy = New System.Windows.Forms.TextBox()
        Me.btnPicChange = New System.Windows.Forms.Button()
        Me.btnPicCrop = New System.Windows.Forms.Button()
        Me.btnPicDelete = New System.Windows.Forms.Button()
        Me.picEmp = New System.Windows.Forms.PictureBox()
        Me.pnlImageCapture = New System.Windows.Forms.Panel()
        Me.picVideoPreview = New System.Windows.Forms.PictureBox()
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBadgeNumber = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboAccessGroup = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.btnConfigurePrinter = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboBadgeType = New System.Windows.Forms.ComboBox()
        Me.lblBadgeType = New System.Windows.Forms.Label()
        Me.lblFC = New System.Windows.Forms.Label()
        Me.nudFacilityCode = New System.Windows.Forms.NumericUpDown()
        Me.pnlUserBadges = New System.Windows.Forms.Panel()
        Me.btnPrintBadge = New System.Windows.Forms.Button()
        Me.cmsClearPrintSettings = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClearPrintSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPrinterSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblUserBadgeCount = New System.Windows.Forms.Label()
        Me.btnRemoveUserBadge = New System.Windows.Forms.Button()
        Me.btnViewEmpHistory = New System.Windows.Forms.Button()
        Me.btnAddUserBadge = New System.Windows.Forms.Button()
        Me.dgvBadges = New System.Windows.Forms.DataGridView()
        Me.colExternalID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRowId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBadges = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBDF1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBDF2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBDF3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colActivatedDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colExpiredDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInvalid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBattery = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFacilityCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBadgeType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.tcInvisible = New System.Windows.Forms.TabControl()
        Me.pnlUserInfo = New System.Windows.Forms.Panel()
        Me.lblErrUserProfile = New System.Windows.Forms.Label()
        Me.btnAddCompany = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblErrLastName = New System.Windows.Forms.Label()
        Me.lblErrFirstName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.cboUserProfiles = New System.Windows.Forms.ComboBox()
        Me.lblEnrollLastName = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblEnrollFirstName = New System.Windows.Forms.Label()
        Me.txtMI = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEmployeeNo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboCompany = New System.Windows.Forms.ComboBox()
        Me.pnlAddBadge = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.clbZones = New System.Windows.Forms.CheckedListBox()
        Me.tcEnroll = New System.Windows.Forms.TabControl()
        Me.tabUser = New System.Windows.Forms.TabPage()
        Me.tabPermissions = New System.Windows.Forms.TabPage()
        Me.tabContactInfo = New System.Windows.Forms.TabPage()
        Me.txtAddressContd = New System.Windows.Forms.TextBox()
        Me.txtPhoneCell = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.txtAddressState = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.txtAddressZip = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.txtAddressCity = New System.Windows.Forms.TextBox()
        Me.tabMisc = New System.Windows.Forms.TabPage()
        Me.flpUDF = New System.Windows.Forms.FlowLayoutPanel()
        Me.pnlCloneTextBox = New System.Windows.Forms.Panel()
        Me.lblUDFStatus = New System.Windows.Forms.Label()
        Me.txtUDFStatus = New System.Windows.Forms.TextBox()
        Me.lblTextBoxClone = New System.Windows.Forms.Label()
        Me.txtUDFValue = New System.Windows.Forms.TextBox()
        Me.pnlCloneCheckBox = New System.Windows.Forms.Panel()
        Me.chkClone = New System.Windows.Forms.CheckBox()
        Me.pnlCloneDTP = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.monthCalUserUDF = New System.Windows.Forms.MonthCalendar()
        Me.cmdEmpImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CaptureNewImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetUpCameraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectExistingImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.picEmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImageCapture.SuspendLayout()
        CType(Me.picVideoPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.nudFacilityCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUserBadges.SuspendLayout()
        Me.cmsClearPrintSettings.SuspendLayout()
        CType(Me.dgvBadges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUserInfo.SuspendLayout()
        Me.pnlAddBadge.SuspendLayout()
        Me.tcEnroll.SuspendLayout()
        Me.tabUser.SuspendLayout()
        Me.tabContactInfo.SuspendLayout()
        Me.tabMisc.SuspendLayout()
        Me.flpUDF.SuspendLayout()
        Me.pnlCloneTextBox.SuspendLayout()
        Me.pnlCloneCheckBox.SuspendLayout()
        Me.pnlCloneDTP.SuspendLayout()
        Me.cmdEmpImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDataCopy
        '
        Me.txtDataCopy.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtDataCopy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtDataCopy.Location = New System.Drawing.Point(0, 176)
        Me.txtDataCopy.Multiline = True
        Me.txtDataCopy.Name = "txtDataCopy"
        Me.txtDataCopy.ReadOnly = True
        Me.txtDataCopy.Size = New System.Drawing.Size(188, 39)
        Me.txtDataCopy.TabIndex = 339
        Me.txtDataCopy.Text = "COPIED TO CLIPBOARD"
        Me.txtDataCopy.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDataCopy.Visible = False
        Me.txtDataCopy.WordWrap = False
        '
        'btnPicChange
        '
        Me.btnPicChange.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnPicChange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPicChange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPicChange.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPicChange.Location = New System.Drawing.Point(2, 2)
        Me.btnPicChange.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPicChange.Name = "btnPicChange"
        Me.btnPicChange.Size = New System.Drawing.Size(58, 27)
        Me.btnPicChange.TabIndex = 0
        Me.btnPicChange.Text = "Change"
        Me.btnPicChange.UseVisualStyleBackColor = False
        '
        'btnPicCrop
        '
        Me.btnPicCrop.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnPicCrop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPicCrop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPicCrop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPicCrop.Location = New System.Drawing.Point(64, 2)
        Me.btnPicCrop.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPicCrop.Name = "btnPicCrop"
        Me.btnPicCrop.Size = New System.Drawing.Size(58, 27)
        Me.btnPicCrop.TabIndex = 46
        Me.btnPicCrop.Text = "Crop"
        Me.btnPicCrop.UseVisualStyleBackColor = False
        '
        'btnPicDelete
        '
        Me.btnPicDelete.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnPicDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPicDelete.Enabled = False
        Me.btnPicDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPicDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPicDelete.Location = New System.Drawing.Point(126, 2)
        Me.btnPicDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPicDelete.Name = "btnPicDelete"
        Me.btnPicDelete.Size = New System.Drawing.Size(60, 27)
        Me.btnPicDelete.TabIndex = 20
        Me.btnPicDelete.Text = "Delete"
        Me.btnPicDelete.UseVisualStyleBackColor = False
        '
        'picEmp
        '
        Me.picEmp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picEmp.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.picEmp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picEmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picEmp.ErrorImage = Nothing
        Me.picEmp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.picEmp.Location = New System.Drawing.Point(0, 0)
        Me.picEmp.Margin = New System.Windows.Forms.Padding(2)
        Me.picEmp.Name = "picEmp"
        Me.picEmp.Size = New System.Drawing.Size(188, 194)
        Me.picEmp.TabIndex = 32
        Me.picEmp.TabStop = False
        '
        'pnlImageCapture
        '
        Me.pnlImageCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImageCapture.Controls.Add(Me.picVideoPreview)
        Me.pnlImageCapture.Controls.Add(Me.btnCapture)
        Me.pnlImageCapture.Location = New System.Drawing.Point(367, 5)
        Me.pnlImageCapture.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlImageCapture.Name = "pnlImageCapture"
        Me.pnlImageCapture.Size = New System.Drawing.Size(188, 246)
        Me.pnlImageCapture.TabIndex = 43
        Me.pnlImageCapture.Visible = False
        '
        'picVideoPreview
        '
        Me.picVideoPreview.Location = New System.Drawing.Point(0, 0)
        Me.picVideoPreview.Name = "picVideoPreview"
        Me.picVideoPreview.Size = New System.Drawing.Size(188, 216)
        Me.picVideoPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picVideoPreview.TabIndex = 340
        Me.picVideoPreview.TabStop = False
        '
        'btnCapture
        '
        Me.btnCapture.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCapture.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCapture.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCapture.Location = New System.Drawing.Point(0, 217)
        Me.btnCapture.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(188, 29)
        Me.btnCapture.TabIndex = 0
        Me.btnCapture.Text = "Capture Image"
        Me.btnCapture.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.txtDataCopy)
        Me.Panel1.Controls.Add(Me.picEmp)
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Location = New System.Drawing.Point(367, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(188, 246)
        Me.Panel1.TabIndex = 340
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnPicChange, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnPicDelete, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnPicCrop, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 215)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(188, 31)
        Me.TableLayoutPanel1.TabIndex = 37
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 65)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 18)
        Me.Label1.TabIndex = 346
        Me.Label1.Text = "Badge Number"
        '
        'txtBadgeNumber
        '
        Me.txtBadgeNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBadgeNumber.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtBadgeNumber.Location = New System.Drawing.Point(3, 87)
        Me.txtBadgeNumber.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBadgeNumber.Name = "txtBadgeNumber"
        Me.txtBadgeNumber.Size = New System.Drawing.Size(352, 27)
        Me.txtBadgeNumber.TabIndex = 365
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(4, 8)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(126, 18)
        Me.Label4.TabIndex = 348
        Me.Label4.Text = "Access Group"
        '
        'cboAccessGroup
        '
        Me.cboAccessGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAccessGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAccessGroup.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cboAccessGroup.FormattingEnabled = True
        Me.cboAccessGroup.Location = New System.Drawing.Point(3, 29)
        Me.cboAccessGroup.Name = "cboAccessGroup"
        Me.cboAccessGroup.Size = New System.Drawing.Size(352, 26)
        Me.cboAccessGroup.TabIndex = 345
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(697, 121)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 18)
        Me.Label5.TabIndex = 351
        Me.Label5.Text = "MI"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblInstruction)
        Me.Panel2.Controls.Add(Me.btnConfigurePrinter)
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(589, 43)
        Me.Panel2.TabIndex = 352
        '
        'lblInstruction
        '
        Me.lblInstruction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruction.Location = New System.Drawing.Point(193, 0)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(245, 43)
        Me.lblInstruction.TabIndex = 7
        Me.lblInstruction.Text = "Enrolling User"
        Me.lblInstruction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnConfigurePrinter
        '
        Me.btnConfigurePrinter.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnConfigurePrinter.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfigurePrinter.Location = New System.Drawing.Point(438, 0)
        Me.btnConfigurePrinter.Name = "btnConfigurePrinter"
        Me.btnConfigurePrinter.Size = New System.Drawing.Size(151, 43)
        Me.btnConfigurePrinter.TabIndex = 8
        Me.btnConfigurePrinter.Text = "Configure Printer"
        Me.btnConfigurePrinter.UseVisualStyleBackColor = True
        Me.btnConfigurePrinter.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnAdd)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnDelete)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnSave)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCancel)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(193, 43)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAdd.Location = New System.Drawing.Point(2, 2)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(74, 38)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "&New"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(80, 2)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(89, 38)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDelete.UseVisualStyleBackColor = False
        Me.btnDelete.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(2, 44)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 38)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(86, 44)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 38)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'cboBadgeType
        '
        Me.cboBadgeType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBadgeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBadgeType.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cboBadgeType.FormattingEnabled = True
        Me.cboBadgeType.Location = New System.Drawing.Point(4, 144)
        Me.cboBadgeType.Name = "cboBadgeType"
        Me.cboBadgeType.Size = New System.Drawing.Size(467, 26)
        Me.cboBadgeType.TabIndex = 358
        '
        'lblBadgeType
        '
        Me.lblBadgeType.AutoSize = True
        Me.lblBadgeType.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblBadgeType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBadgeType.Location = New System.Drawing.Point(5, 123)
        Me.lblBadgeType.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBadgeType.Name = "lblBadgeType"
        Me.lblBadgeType.Size = New System.Drawing.Size(113, 18)
        Me.lblBadgeType.TabIndex = 357
        Me.lblBadgeType.Text = "Badge Type"
        '
        'lblFC
        '
        Me.lblFC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFC.AutoSize = True
        Me.lblFC.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblFC.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFC.Location = New System.Drawing.Point(540, 123)
        Me.lblFC.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFC.Name = "lblFC"
        Me.lblFC.Size = New System.Drawing.Size(30, 18)
        Me.lblFC.TabIndex = 359
        Me.lblFC.Text = "FC"
        '
        'nudFacilityCode
        '
        Me.nudFacilityCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudFacilityCode.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nudFacilityCode.Location = New System.Drawing.Point(478, 143)
        Me.nudFacilityCode.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudFacilityCode.Name = "nudFacilityCode"
        Me.nudFacilityCode.Size = New System.Drawing.Size(95, 27)
        Me.nudFacilityCode.TabIndex = 360
        '
        'pnlUserBadges
        '
        Me.pnlUserBadges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlUserBadges.Controls.Add(Me.btnPrintBadge)
        Me.pnlUserBadges.Controls.Add(Me.lblUserBadgeCount)
        Me.pnlUserBadges.Controls.Add(Me.btnRemoveUserBadge)
        Me.pnlUserBadges.Controls.Add(Me.btnViewEmpHistory)
        Me.pnlUserBadges.Controls.Add(Me.btnAddUserBadge)
        Me.pnlUserBadges.Controls.Add(Me.dgvBadges)
        Me.pnlUserBadges.Controls.Add(Me.tcInvisible)
        Me.pnlUserBadges.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlUserBadges.Location = New System.Drawing.Point(3, 493)
        Me.pnlUserBadges.Name = "pnlUserBadges"
        Me.pnlUserBadges.Size = New System.Drawing.Size(575, 157)
        Me.pnlUserBadges.TabIndex = 364
        '
        'btnPrintBadge
        '
        Me.btnPrintBadge.ContextMenuStrip = Me.cmsClearPrintSettings
        Me.btnPrintBadge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnPrintBadge.Image = My.Resources.Resources.Print
        Me.btnPrintBadge.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrintBadge.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintBadge.Location = New System.Drawing.Point(267, 2)
        Me.btnPrintBadge.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintBadge.Name = "btnPrintBadge"
        Me.btnPrintBadge.Size = New System.Drawing.Size(105, 27)
        Me.btnPrintBadge.TabIndex = 76
        Me.btnPrintBadge.Text = "Print Badge    "
        Me.btnPrintBadge.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrintBadge.UseVisualStyleBackColor = True
        Me.btnPrintBadge.Visible = False
        '
        'cmsClearPrintSettings
        '
        Me.cmsClearPrintSettings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearPrintSettingsToolStripMenuItem, Me.SetPrinterSettingsToolStripMenuItem})
        Me.cmsClearPrintSettings.Name = "cmsClearPrintSettings"
        Me.cmsClearPrintSettings.Size = New System.Drawing.Size(175, 48)
        '
        'ClearPrintSettingsToolStripMenuItem
        '
        Me.ClearPrintSettingsToolStripMenuItem.Name = "ClearPrintSettingsToolStripMenuItem"
        Me.ClearPrintSettingsToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.ClearPrintSettingsToolStripMenuItem.Text = "Clear Print Settings"
        '
        'SetPrinterSettingsToolStripMenuItem
        '
        Me.SetPrinterSettingsToolStripMenuItem.Name = "SetPrinterSettingsToolStripMenuItem"
        Me.SetPrinterSettingsToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.SetPrinterSettingsToolStripMenuItem.Text = "Set Printer Settings"
        '
        'lblUserBadgeCount
        '
        Me.lblUserBadgeCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserBadgeCount.Location = New System.Drawing.Point(0, 0)
        Me.lblUserBadgeCount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblUserBadgeCount.Name = "lblUserBadgeCount"
        Me.lblUserBadgeCount.Size = New System.Drawing.Size(46, 29)
        Me.lblUserBadgeCount.TabIndex = 31
        Me.lblUserBadgeCount.Text = "Badges:"
        '
        'btnRemoveUserBadge
        '
        Me.btnRemoveUserBadge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnRemoveUserBadge.Image = CType(resources.GetObject("btnRemoveUserBadge.Image"), System.Drawing.Image)
        Me.btnRemoveUserBadge.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveUserBadge.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRemoveUserBadge.Location = New System.Drawing.Point(159, 2)
        Me.btnRemoveUserBadge.Name = "btnRemoveUserBadge"
        Me.btnRemoveUserBadge.Size = New System.Drawing.Size(105, 27)
        Me.btnRemoveUserBadge.TabIndex = 75
        Me.btnRemoveUserBadge.Text = "Delete Badge "
        Me.btnRemoveUserBadge.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveUserBadge.UseVisualStyleBackColor = True
        '
        'btnViewEmpHistory
        '
        Me.btnViewEmpHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnViewEmpHistory.Image = CType(resources.GetObject("btnViewEmpHistory.Image"), System.Drawing.Image)
        Me.btnViewEmpHistory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnViewEmpHistory.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnViewEmpHistory.Location = New System.Drawing.Point(376, 2)
        Me.btnViewEmpHistory.Margin = New System.Windows.Forms.Padding(2)
        Me.btnViewEmpHistory.Name = "btnViewEmpHistory"
        Me.btnViewEmpHistory.Size = New System.Drawing.Size(105, 27)
        Me.btnViewEmpHistory.TabIndex = 0
        Me.btnViewEmpHistory.Text = "View History   "
        Me.btnViewEmpHistory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnViewEmpHistory.UseVisualStyleBackColor = True
        Me.btnViewEmpHistory.Visible = False
        '
        'btnAddUserBadge
        '
        Me.btnAddUserBadge.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.btnAddUserBadge.Image = CType(resources.GetObject("btnAddUserBadge.Image"), System.Drawing.Image)
        Me.btnAddUserBadge.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddUserBadge.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAddUserBadge.Location = New System.Drawing.Point(51, 2)
        Me.btnAddUserBadge.Name = "btnAddUserBadge"
        Me.btnAddUserBadge.Size = New System.Drawing.Size(105, 27)
        Me.btnAddUserBadge.TabIndex = 74
        Me.btnAddUserBadge.Text = "Add Badge    "
        Me.btnAddUserBadge.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddUserBadge.UseVisualStyleBackColor = True
        '
        'dgvBadges
        '
        Me.dgvBadges.AllowUserToAddRows = False
        Me.dgvBadges.AllowUserToDeleteRows = False
        Me.dgvBadges.AllowUserToOrderColumns = True
        Me.dgvBadges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvBadges.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvBadges.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colExternalID, Me.colRowId, Me.colBadges, Me.colBDF1, Me.colBDF2, Me.colBDF3, Me.colActivatedDate, Me.colExpiredDate, Me.colInvalid, Me.colBattery, Me.colFacilityCode, Me.colBadgeType})
        Me.dgvBadges.Location = New System.Drawing.Point(3, 35)
        Me.dgvBadges.MultiSelect = False
        Me.dgvBadges.Name = "dgvBadges"
        Me.dgvBadges.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvBadges.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvBadges.ShowCellErrors = False
        Me.dgvBadges.ShowRowErrors = False
        Me.dgvBadges.Size = New System.Drawing.Size(566, 116)
        Me.dgvBadges.TabIndex = 73
        '
        'colExternalID
        '
        Me.colExternalID.HeaderText = "External ID"
        Me.colExternalID.Name = "colExternalID"
        Me.colExternalID.ReadOnly = True
        Me.colExternalID.Visible = False
        '
        'colRowId
        '
        Me.colRowId.HeaderText = "ID"
        Me.colRowId.Name = "colRowId"
        Me.colRowId.ReadOnly = True
        Me.colRowId.Visible = False
        '
        'colBadges
        '
        Me.colBadges.FillWeight = 80.0!
        Me.colBadges.HeaderText = "Badge"
        Me.colBadges.Name = "colBadges"
        Me.colBadges.ReadOnly = True
        '
        'colBDF1
        '
        Me.colBDF1.HeaderText = "BDF1"
        Me.colBDF1.Name = "colBDF1"
        Me.colBDF1.Visible = False
        '
        'colBDF2
        '
        Me.colBDF2.HeaderText = "BDF2"
        Me.colBDF2.Name = "colBDF2"
        Me.colBDF2.Visible = False
        '
        'colBDF3
        '
        Me.colBDF3.HeaderText = "BDF3"
        Me.colBDF3.Name = "colBDF3"
        Me.colBDF3.Visible = False
        '
        'colActivatedDate
        '
        Me.colActivatedDate.FillWeight = 80.0!
        Me.colActivatedDate.HeaderText = "Activated Date"
        Me.colActivatedDate.Name = "colActivatedDate"
        Me.colActivatedDate.ReadOnly = True
        '
        'colExpiredDate
        '
        Me.colExpiredDate.FillWeight = 80.0!
        Me.colExpiredDate.HeaderText = "Expired Date"
        Me.colExpiredDate.Name = "colExpiredDate"
        '
        'colInvalid
        '
        Me.colInvalid.FillWeight = 80.0!
        Me.colInvalid.HeaderText = "Invalid"
        Me.colInvalid.Name = "colInvalid"
        '
        'colBattery
        '
        Me.colBattery.HeaderText = "Battery"
        Me.colBattery.Name = "colBattery"
        Me.colBattery.ReadOnly = True
        Me.colBattery.Visible = False
        '
        'colFacilityCode
        '
        Me.colFacilityCode.FillWeight = 80.0!
        Me.colFacilityCode.HeaderText = "FC"
        Me.colFacilityCode.Name = "colFacilityCode"
        '
        'colBadgeType
        '
        Me.colBadgeType.FillWeight = 80.0!
        Me.colBadgeType.HeaderText = "Badge Type"
        Me.colBadgeType.Name = "colBadgeType"
        Me.colBadgeType.ReadOnly = True
        Me.colBadgeType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colBadgeType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'tcInvisible
        '
        Me.tcInvisible.Location = New System.Drawing.Point(484, 3)
        Me.tcInvisible.Name = "tcInvisible"
        Me.tcInvisible.SelectedIndex = 0
        Me.tcInvisible.Size = New System.Drawing.Size(200, 100)
        Me.tcInvisible.TabIndex = 353
        Me.tcInvisible.Visible = False
        '
        'pnlUserInfo
        '
        Me.pnlUserInfo.AutoScroll = True
        Me.pnlUserInfo.Controls.Add(Me.lblErrUserProfile)
        Me.pnlUserInfo.Controls.Add(Me.btnAddCompany)
        Me.pnlUserInfo.Controls.Add(Me.Label11)
        Me.pnlUserInfo.Controls.Add(Me.lblErrLastName)
        Me.pnlUserInfo.Controls.Add(Me.lblErrFirstName)
        Me.pnlUserInfo.Controls.Add(Me.txtLastName)
        Me.pnlUserInfo.Controls.Add(Me.cboUserProfiles)
        Me.pnlUserInfo.Controls.Add(Me.Panel1)
        Me.pnlUserInfo.Controls.Add(Me.pnlImageCapture)
        Me.pnlUserInfo.Controls.Add(Me.lblEnrollLastName)
        Me.pnlUserInfo.Controls.Add(Me.Label10)
        Me.pnlUserInfo.Controls.Add(Me.txtFirstName)
        Me.pnlUserInfo.Controls.Add(Me.lblEnrollFirstName)
        Me.pnlUserInfo.Controls.Add(Me.txtMI)
        Me.pnlUserInfo.Controls.Add(Me.Label7)
        Me.pnlUserInfo.Controls.Add(Me.Label5)
        Me.pnlUserInfo.Controls.Add(Me.txtEmployeeNo)
        Me.pnlUserInfo.Controls.Add(Me.Label6)
        Me.pnlUserInfo.Controls.Add(Me.cboCompany)
        Me.pnlUserInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUserInfo.Location = New System.Drawing.Point(3, 3)
        Me.pnlUserInfo.Name = "pnlUserInfo"
        Me.pnlUserInfo.Size = New System.Drawing.Size(575, 296)
        Me.pnlUserInfo.TabIndex = 77
        '
        'lblErrUserProfile
        '
        Me.lblErrUserProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrUserProfile.AutoSize = True
        Me.lblErrUserProfile.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrUserProfile.ForeColor = System.Drawing.Color.Red
        Me.lblErrUserProfile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblErrUserProfile.Location = New System.Drawing.Point(336, 242)
        Me.lblErrUserProfile.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErrUserProfile.Name = "lblErrUserProfile"
        Me.lblErrUserProfile.Size = New System.Drawing.Size(19, 18)
        Me.lblErrUserProfile.TabIndex = 368
        Me.lblErrUserProfile.Text = "*"
        Me.lblErrUserProfile.Visible = False
        '
        'btnAddCompany
        '
        Me.btnAddCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddCompany.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.btnAddCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddCompany.Image = CType(resources.GetObject("btnAddCompany.Image"), System.Drawing.Image)
        Me.btnAddCompany.Location = New System.Drawing.Point(326, 144)
        Me.btnAddCompany.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAddCompany.Name = "btnAddCompany"
        Me.btnAddCompany.Size = New System.Drawing.Size(28, 28)
        Me.btnAddCompany.TabIndex = 367
        Me.btnAddCompany.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnAddCompany.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(324, 5)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 18)
        Me.Label11.TabIndex = 366
        Me.Label11.Text = "MI"
        '
        'lblErrLastName
        '
        Me.lblErrLastName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrLastName.AutoSize = True
        Me.lblErrLastName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrLastName.ForeColor = System.Drawing.Color.Red
        Me.lblErrLastName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblErrLastName.Location = New System.Drawing.Point(325, 64)
        Me.lblErrLastName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErrLastName.Name = "lblErrLastName"
        Me.lblErrLastName.Size = New System.Drawing.Size(19, 18)
        Me.lblErrLastName.TabIndex = 365
        Me.lblErrLastName.Text = "*"
        Me.lblErrLastName.Visible = False
        '
        'lblErrFirstName
        '
        Me.lblErrFirstName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrFirstName.AutoSize = True
        Me.lblErrFirstName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrFirstName.ForeColor = System.Drawing.Color.Red
        Me.lblErrFirstName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblErrFirstName.Location = New System.Drawing.Point(272, 5)
        Me.lblErrFirstName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErrFirstName.Name = "lblErrFirstName"
        Me.lblErrFirstName.Size = New System.Drawing.Size(19, 18)
        Me.lblErrFirstName.TabIndex = 364
        Me.lblErrFirstName.Text = "*"
        Me.lblErrFirstName.Visible = False
        '
        'txtLastName
        '
        Me.txtLastName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtLastName.Location = New System.Drawing.Point(6, 86)
        Me.txtLastName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(349, 27)
        Me.txtLastName.TabIndex = 343
        '
        'cboUserProfiles
        '
        Me.cboUserProfiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUserProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserProfiles.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cboUserProfiles.FormattingEnabled = True
        Me.cboUserProfiles.Location = New System.Drawing.Point(6, 263)
        Me.cboUserProfiles.Name = "cboUserProfiles"
        Me.cboUserProfiles.Size = New System.Drawing.Size(349, 26)
        Me.cboUserProfiles.TabIndex = 363
        '
        'lblEnrollLastName
        '
        Me.lblEnrollLastName.AutoSize = True
        Me.lblEnrollLastName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEnrollLastName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEnrollLastName.Location = New System.Drawing.Point(5, 64)
        Me.lblEnrollLastName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEnrollLastName.Name = "lblEnrollLastName"
        Me.lblEnrollLastName.Size = New System.Drawing.Size(101, 18)
        Me.lblEnrollLastName.TabIndex = 344
        Me.lblEnrollLastName.Text = "Last Name"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(6, 242)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(111, 18)
        Me.Label10.TabIndex = 362
        Me.Label10.Text = "User Profile"
        '
        'txtFirstName
        '
        Me.txtFirstName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFirstName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtFirstName.Location = New System.Drawing.Point(7, 27)
        Me.txtFirstName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(284, 27)
        Me.txtFirstName.TabIndex = 341
        '
        'lblEnrollFirstName
        '
        Me.lblEnrollFirstName.AutoSize = True
        Me.lblEnrollFirstName.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEnrollFirstName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEnrollFirstName.Location = New System.Drawing.Point(6, 5)
        Me.lblEnrollFirstName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEnrollFirstName.Name = "lblEnrollFirstName"
        Me.lblEnrollFirstName.Size = New System.Drawing.Size(102, 18)
        Me.lblEnrollFirstName.TabIndex = 343
        Me.lblEnrollFirstName.Text = "First Name"
        '
        'txtMI
        '
        Me.txtMI.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMI.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtMI.Location = New System.Drawing.Point(295, 27)
        Me.txtMI.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMI.Name = "txtMI"
        Me.txtMI.Size = New System.Drawing.Size(60, 27)
        Me.txtMI.TabIndex = 342
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(5, 182)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 18)
        Me.Label7.TabIndex = 356
        Me.Label7.Text = "Employee Number"
        '
        'txtEmployeeNo
        '
        Me.txtEmployeeNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmployeeNo.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtEmployeeNo.Location = New System.Drawing.Point(6, 204)
        Me.txtEmployeeNo.Margin = New System.Windows.Forms.Padding(2)
        Me.txtEmployeeNo.Name = "txtEmployeeNo"
        Me.txtEmployeeNo.Size = New System.Drawing.Size(349, 27)
        Me.txtEmployeeNo.TabIndex = 355
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(6, 123)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 18)
        Me.Label6.TabIndex = 353
        Me.Label6.Text = "Company"
        '
        'cboCompany
        '
        Me.cboCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCompany.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cboCompany.FormattingEnabled = True
        Me.cboCompany.Location = New System.Drawing.Point(6, 144)
        Me.cboCompany.Name = "cboCompany"
        Me.cboCompany.Size = New System.Drawing.Size(315, 26)
        Me.cboCompany.TabIndex = 354
        '
        'pnlAddBadge
        '
        Me.pnlAddBadge.Controls.Add(Me.Label8)
        Me.pnlAddBadge.Controls.Add(Me.clbZones)
        Me.pnlAddBadge.Controls.Add(Me.Label1)
        Me.pnlAddBadge.Controls.Add(Me.nudFacilityCode)
        Me.pnlAddBadge.Controls.Add(Me.lblFC)
        Me.pnlAddBadge.Controls.Add(Me.txtBadgeNumber)
        Me.pnlAddBadge.Controls.Add(Me.cboBadgeType)
        Me.pnlAddBadge.Controls.Add(Me.Label4)
        Me.pnlAddBadge.Controls.Add(Me.cboAccessGroup)
        Me.pnlAddBadge.Controls.Add(Me.lblBadgeType)
        Me.pnlAddBadge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAddBadge.Location = New System.Drawing.Point(3, 299)
        Me.pnlAddBadge.Name = "pnlAddBadge"
        Me.pnlAddBadge.Size = New System.Drawing.Size(575, 194)
        Me.pnlAddBadge.TabIndex = 78
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(358, 8)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(125, 18)
        Me.Label8.TabIndex = 368
        Me.Label8.Text = "Access Zones"
        '
        'clbZones
        '
        Me.clbZones.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbZones.CheckOnClick = True
        Me.clbZones.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbZones.FormattingEnabled = True
        Me.clbZones.IntegralHeight = False
        Me.clbZones.Location = New System.Drawing.Point(361, 29)
        Me.clbZones.Name = "clbZones"
        Me.clbZones.Size = New System.Drawing.Size(209, 85)
        Me.clbZones.TabIndex = 367
        '
        'tcEnroll
        '
        Me.tcEnroll.Controls.Add(Me.tabUser)
        Me.tcEnroll.Controls.Add(Me.tabPermissions)
        Me.tcEnroll.Controls.Add(Me.tabContactInfo)
        Me.tcEnroll.Controls.Add(Me.tabMisc)
        Me.tcEnroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcEnroll.Location = New System.Drawing.Point(0, 43)
        Me.tcEnroll.Name = "tcEnroll"
        Me.tcEnroll.SelectedIndex = 0
        Me.tcEnroll.Size = New System.Drawing.Size(589, 679)
        Me.tcEnroll.TabIndex = 77
        '
        'tabUser
        '
        Me.tabUser.Controls.Add(Me.pnlAddBadge)
        Me.tabUser.Controls.Add(Me.pnlUserInfo)
        Me.tabUser.Controls.Add(Me.pnlUserBadges)
        Me.tabUser.Location = New System.Drawing.Point(4, 22)
        Me.tabUser.Name = "tabUser"
        Me.tabUser.Padding = New System.Windows.Forms.Padding(3)
        Me.tabUser.Size = New System.Drawing.Size(581, 653)
        Me.tabUser.TabIndex = 0
        Me.tabUser.Text = "User"
        Me.tabUser.UseVisualStyleBackColor = True
        '
        'tabPermissions
        '
        Me.tabPermissions.Location = New System.Drawing.Point(4, 22)
        Me.tabPermissions.Name = "tabPermissions"
        Me.tabPermissions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPermissions.Size = New System.Drawing.Size(581, 653)
        Me.tabPermissions.TabIndex = 1
        Me.tabPermissions.Text = "Permissions"
        Me.tabPermissions.UseVisualStyleBackColor = True
        '
        'tabContactInfo
        '
        Me.tabContactInfo.Controls.Add(Me.txtAddressContd)
        Me.tabContactInfo.Controls.Add(Me.txtPhoneCell)
        Me.tabContactInfo.Controls.Add(Me.Label23)
        Me.tabContactInfo.Controls.Add(Me.Label24)
        Me.tabContactInfo.Controls.Add(Me.txtPhone)
        Me.tabContactInfo.Controls.Add(Me.Label25)
        Me.tabContactInfo.Controls.Add(Me.Label26)
        Me.tabContactInfo.Controls.Add(Me.txtAddress)
        Me.tabContactInfo.Controls.Add(Me.txtAddressState)
        Me.tabContactInfo.Controls.Add(Me.Label88)
        Me.tabContactInfo.Controls.Add(Me.txtAddressZip)
        Me.tabContactInfo.Controls.Add(Me.Label89)
        Me.tabContactInfo.Controls.Add(Me.Label90)
        Me.tabContactInfo.Controls.Add(Me.txtAddressCity)
        Me.tabContactInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabContactInfo.Name = "tabContactInfo"
        Me.tabContactInfo.Size = New System.Drawing.Size(581, 653)
        Me.tabContactInfo.TabIndex = 2
        Me.tabContactInfo.Text = "Contact Info"
        Me.tabContactInfo.UseVisualStyleBackColor = True
        '
        'txtAddressContd
        '
        Me.txtAddressContd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddressContd.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAddressContd.Location = New System.Drawing.Point(10, 210)
        Me.txtAddressContd.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddressContd.Name = "txtAddressContd"
        Me.txtAddressContd.Size = New System.Drawing.Size(368, 27)
        Me.txtAddressContd.TabIndex = 50
        '
        'txtPhoneCell
        '
        Me.txtPhoneCell.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPhoneCell.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtPhoneCell.Location = New System.Drawing.Point(9, 89)
        Me.txtPhoneCell.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPhoneCell.Name = "txtPhoneCell"
        Me.txtPhoneCell.Size = New System.Drawing.Size(368, 27)
        Me.txtPhoneCell.TabIndex = 20
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label23.Location = New System.Drawing.Point(8, 67)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 18)
        Me.Label23.TabIndex = 371
        Me.Label23.Text = "Cell Phone"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label24.Location = New System.Drawing.Point(10, 190)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(157, 18)
        Me.Label24.TabIndex = 376
        Me.Label24.Text = "Address (cont'd)"
        '
        'txtPhone
        '
        Me.txtPhone.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPhone.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtPhone.Location = New System.Drawing.Point(10, 30)
        Me.txtPhone.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(367, 27)
        Me.txtPhone.TabIndex = 10
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label25.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label25.Location = New System.Drawing.Point(9, 8)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(64, 18)
        Me.Label25.TabIndex = 370
        Me.Label25.Text = "Phone"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label26.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label26.Location = New System.Drawing.Point(9, 130)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(79, 18)
        Me.Label26.TabIndex = 375
        Me.Label26.Text = "Address"
        '
        'txtAddress
        '
        Me.txtAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAddress.Location = New System.Drawing.Point(10, 152)
        Me.txtAddress.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(368, 27)
        Me.txtAddress.TabIndex = 40
        '
        'txtAddressState
        '
        Me.txtAddressState.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddressState.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAddressState.Location = New System.Drawing.Point(213, 268)
        Me.txtAddressState.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddressState.Name = "txtAddressState"
        Me.txtAddressState.Size = New System.Drawing.Size(80, 27)
        Me.txtAddressState.TabIndex = 70
        '
        'Label88
        '
        Me.Label88.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label88.AutoSize = True
        Me.Label88.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label88.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label88.Location = New System.Drawing.Point(295, 247)
        Me.Label88.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(34, 18)
        Me.Label88.TabIndex = 48
        Me.Label88.Text = "Zip"
        '
        'txtAddressZip
        '
        Me.txtAddressZip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddressZip.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAddressZip.Location = New System.Drawing.Point(298, 268)
        Me.txtAddressZip.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddressZip.Name = "txtAddressZip"
        Me.txtAddressZip.Size = New System.Drawing.Size(80, 27)
        Me.txtAddressZip.TabIndex = 80
        '
        'Label89
        '
        Me.Label89.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label89.AutoSize = True
        Me.Label89.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label89.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label89.Location = New System.Drawing.Point(213, 247)
        Me.Label89.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(55, 18)
        Me.Label89.TabIndex = 47
        Me.Label89.Text = "State"
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label90.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label90.Location = New System.Drawing.Point(9, 247)
        Me.Label90.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(41, 18)
        Me.Label90.TabIndex = 46
        Me.Label90.Text = "City"
        '
        'txtAddressCity
        '
        Me.txtAddressCity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddressCity.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAddressCity.Location = New System.Drawing.Point(12, 268)
        Me.txtAddressCity.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddressCity.Name = "txtAddressCity"
        Me.txtAddressCity.Size = New System.Drawing.Size(195, 27)
        Me.txtAddressCity.TabIndex = 60
        '
        'tabMisc
        '
        Me.tabMisc.Controls.Add(Me.flpUDF)
        Me.tabMisc.Controls.Add(Me.monthCalUserUDF)
        Me.tabMisc.Location = New System.Drawing.Point(4, 22)
        Me.tabMisc.Name = "tabMisc"
        Me.tabMisc.Size = New System.Drawing.Size(581, 653)
        Me.tabMisc.TabIndex = 3
        Me.tabMisc.Text = "Misc"
        Me.tabMisc.UseVisualStyleBackColor = True
        '
        'flpUDF
        '
        Me.flpUDF.AutoScroll = True
        Me.flpUDF.BackColor = System.Drawing.SystemColors.Window
        Me.flpUDF.Controls.Add(Me.pnlCloneTextBox)
        Me.flpUDF.Controls.Add(Me.pnlCloneCheckBox)
        Me.flpUDF.Controls.Add(Me.pnlCloneDTP)
        Me.flpUDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpUDF.Location = New System.Drawing.Point(0, 0)
        Me.flpUDF.Name = "flpUDF"
        Me.flpUDF.Size = New System.Drawing.Size(581, 653)
        Me.flpUDF.TabIndex = 52
        '
        'pnlCloneTextBox
        '
        Me.pnlCloneTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCloneTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCloneTextBox.Controls.Add(Me.lblUDFStatus)
        Me.pnlCloneTextBox.Controls.Add(Me.txtUDFStatus)
        Me.pnlCloneTextBox.Controls.Add(Me.lblTextBoxClone)
        Me.pnlCloneTextBox.Controls.Add(Me.txtUDFValue)
        Me.pnlCloneTextBox.Location = New System.Drawing.Point(3, 1)
        Me.pnlCloneTextBox.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.pnlCloneTextBox.Name = "pnlCloneTextBox"
        Me.pnlCloneTextBox.Size = New System.Drawing.Size(575, 78)
        Me.pnlCloneTextBox.TabIndex = 0
        Me.pnlCloneTextBox.Tag = "clone"
        Me.pnlCloneTextBox.Visible = False
        '
        'lblUDFStatus
        '
        Me.lblUDFStatus.AutoSize = True
        Me.lblUDFStatus.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUDFStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUDFStatus.Location = New System.Drawing.Point(293, 2)
        Me.lblUDFStatus.Name = "lblUDFStatus"
        Me.lblUDFStatus.Size = New System.Drawing.Size(64, 18)
        Me.lblUDFStatus.TabIndex = 6
        Me.lblUDFStatus.Text = "Status"
        '
        'txtUDFStatus
        '
        Me.txtUDFStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUDFStatus.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtUDFStatus.Location = New System.Drawing.Point(293, 23)
        Me.txtUDFStatus.Multiline = True
        Me.txtUDFStatus.Name = "txtUDFStatus"
        Me.txtUDFStatus.Size = New System.Drawing.Size(277, 52)
        Me.txtUDFStatus.TabIndex = 4
        Me.txtUDFStatus.Tag = "STATUS"
        '
        'lblTextBoxClone
        '
        Me.lblTextBoxClone.AutoSize = True
        Me.lblTextBoxClone.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextBoxClone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTextBoxClone.Location = New System.Drawing.Point(10, 2)
        Me.lblTextBoxClone.Name = "lblTextBoxClone"
        Me.lblTextBoxClone.Size = New System.Drawing.Size(55, 18)
        Me.lblTextBoxClone.TabIndex = 1
        Me.lblTextBoxClone.Text = "UDF1"
        '
        'txtUDFValue
        '
        Me.txtUDFValue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUDFValue.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUDFValue.Location = New System.Drawing.Point(13, 23)
        Me.txtUDFValue.Multiline = True
        Me.txtUDFValue.Name = "txtUDFValue"
        Me.txtUDFValue.Size = New System.Drawing.Size(274, 52)
        Me.txtUDFValue.TabIndex = 0
        Me.txtUDFValue.Tag = "VALUE"
        '
        'pnlCloneCheckBox
        '
        Me.pnlCloneCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCloneCheckBox.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCloneCheckBox.Controls.Add(Me.chkClone)
        Me.pnlCloneCheckBox.Location = New System.Drawing.Point(3, 81)
        Me.pnlCloneCheckBox.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.pnlCloneCheckBox.Name = "pnlCloneCheckBox"
        Me.pnlCloneCheckBox.Size = New System.Drawing.Size(575, 28)
        Me.pnlCloneCheckBox.TabIndex = 1
        Me.pnlCloneCheckBox.Tag = "clone"
        Me.pnlCloneCheckBox.Visible = False
        '
        'chkClone
        '
        Me.chkClone.AutoSize = True
        Me.chkClone.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkClone.Location = New System.Drawing.Point(12, 3)
        Me.chkClone.Name = "chkClone"
        Me.chkClone.Size = New System.Drawing.Size(74, 22)
        Me.chkClone.TabIndex = 0
        Me.chkClone.Text = "UDF2"
        Me.chkClone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClone.UseVisualStyleBackColor = True
        '
        'pnlCloneDTP
        '
        Me.pnlCloneDTP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCloneDTP.BackColor = System.Drawing.SystemColors.Window
        Me.pnlCloneDTP.Controls.Add(Me.Label9)
        Me.pnlCloneDTP.Controls.Add(Me.TextBox1)
        Me.pnlCloneDTP.Location = New System.Drawing.Point(3, 111)
        Me.pnlCloneDTP.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.pnlCloneDTP.Name = "pnlCloneDTP"
        Me.pnlCloneDTP.Size = New System.Drawing.Size(575, 78)
        Me.pnlCloneDTP.TabIndex = 2
        Me.pnlCloneDTP.Tag = "clone"
        Me.pnlCloneDTP.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(10, 2)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 18)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "UDF3"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(13, 23)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(559, 52)
        Me.TextBox1.TabIndex = 0
        '
        'monthCalUserUDF
        '
        Me.monthCalUserUDF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.monthCalUserUDF.Location = New System.Drawing.Point(0, 0)
        Me.monthCalUserUDF.MaxSelectionCount = 1
        Me.monthCalUserUDF.Name = "monthCalUserUDF"
        Me.monthCalUserUDF.TabIndex = 230
        Me.monthCalUserUDF.Tag = "clone"
        Me.monthCalUserUDF.Visible = False
        '
        'cmdEmpImage
        '
        Me.cmdEmpImage.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmdEmpImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CaptureNewImageToolStripMenuItem, Me.SetUpCameraToolStripMenuItem, Me.SelectExistingImageToolStripMenuItem})
        Me.cmdEmpImage.Name = "ContextMenuStripEmpImage"
        Me.cmdEmpImage.Size = New System.Drawing.Size(186, 70)
        '
        'CaptureNewImageToolStripMenuItem
        '
        Me.CaptureNewImageToolStripMenuItem.Name = "CaptureNewImageToolStripMenuItem"
        Me.CaptureNewImageToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CaptureNewImageToolStripMenuItem.Text = "Capture New Image"
        '
        'SetUpCameraToolStripMenuItem
        '
        Me.SetUpCameraToolStripMenuItem.Name = "SetUpCameraToolStripMenuItem"
        Me.SetUpCameraToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SetUpCameraToolStripMenuItem.Text = "Set Up Camera"
        '
        'SelectExistingImageToolStripMenuItem
        '
        Me.SelectExistingImageToolStripMenuItem.Name = "SelectExistingImageToolStripMenuItem"
        Me.SelectExistingImageToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SelectExistingImageToolStripMenuItem.Text = "Select Existing Image"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "External ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn3.HeaderText = "Badge"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 87
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn4.HeaderText = "Activated Date"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 87
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn5.HeaderText = "Expired Date"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 87
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn6.HeaderText = "Invalid"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 88
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Battery"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn8.HeaderText = "FC"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 87
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.FillWeight = 80.0!
        Me.DataGridViewComboBoxColumn1.HeaderText = "Badge Type"
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.ReadOnly = True
        Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewComboBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewComboBoxColumn1.Width = 87
        '
        'frmEnroll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 722)
        Me.Controls.Add(Me.tcEnroll)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEnroll"
        Me.Text = "frmEnroll"
        CType(Me.picEmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImageCapture.ResumeLayout(False)
        CType(Me.picVideoPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        CType(Me.nudFacilityCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUserBadges.ResumeLayout(False)
        Me.cmsClearPrintSettings.ResumeLayout(False)
        CType(Me.dgvBadges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUserInfo.ResumeLayout(False)
        Me.pnlUserInfo.PerformLayout()
        Me.pnlAddBadge.ResumeLayout(False)
        Me.pnlAddBadge.PerformLayout()
        Me.tcEnroll.ResumeLayout(False)
        Me.tabUser.ResumeLayout(False)
        Me.tabContactInfo.ResumeLayout(False)
        Me.tabContactInfo.PerformLayout()
        Me.tabMisc.ResumeLayout(False)
        Me.flpUDF.ResumeLayout(False)
        Me.pnlCloneTextBox.ResumeLayout(False)
        Me.pnlCloneTextBox.PerformLayout()
        Me.pnlCloneCheckBox.ResumeLayout(False)
        Me.pnlCloneCheckBox.PerformLayout()
        Me.pnlCloneDTP.ResumeLayout(False)
        Me.pnlCloneDTP.PerformLayout()
        Me.cmdEmpImage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
