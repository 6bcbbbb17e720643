<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHostUsers
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHostUsers))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lblAddEditFilteredOn = New System.Windows.Forms.Label()
        Me.lstRecords = New System.Windows.Forms.ListBox()
        Me.CustomPanel6 = New Ralvaria.Controls.CustomPanel()
        Me.lblUsersHeader = New System.Windows.Forms.Label()
        Me.pnlUserProfileSelection = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboUserProfiles = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearchGo = New System.Windows.Forms.Button()
        Me.btnSearchClr = New System.Windows.Forms.Button()
        Me.tsPageNav = New System.Windows.Forms.ToolStrip()
        Me.ToolStripNavFirst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripNavBack = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripTextBoxCurrentRecord = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripNavLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripNavNext = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripNavLast = New System.Windows.Forms.ToolStripButton()
        Me.dpHost = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.ilsButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.cpSearch = New Ralvaria.Controls.CustomPanel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.CustomPanel6.SuspendLayout()
        Me.pnlUserProfileSelection.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tsPageNav.SuspendLayout()
        Me.cpSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAddEditFilteredOn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstRecords)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomPanel6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlUserProfileSelection)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tsPageNav)
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dpHost)
        '
        'lblAddEditFilteredOn
        '
        resources.ApplyResources(Me.lblAddEditFilteredOn, "lblAddEditFilteredOn")
        Me.lblAddEditFilteredOn.BackColor = System.Drawing.Color.Tomato
        Me.lblAddEditFilteredOn.ForeColor = System.Drawing.Color.Black
        Me.lblAddEditFilteredOn.Name = "lblAddEditFilteredOn"
        '
        'lstRecords
        '
        resources.ApplyResources(Me.lstRecords, "lstRecords")
        Me.lstRecords.FormattingEnabled = True
        Me.lstRecords.Name = "lstRecords"
        '
        'CustomPanel6
        '
        Me.CustomPanel6.BackColor = System.Drawing.SystemColors.Control
        Me.CustomPanel6.BackColor2 = System.Drawing.SystemColors.Control
        Me.CustomPanel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CustomPanel6.BorderWidth = 2
        Me.CustomPanel6.Controls.Add(Me.lblUsersHeader)
        Me.CustomPanel6.Curvature = 5
        Me.CustomPanel6.CurveMode = Ralvaria.Controls.CornerCurveMode.AllSmooth
        resources.ApplyResources(Me.CustomPanel6, "CustomPanel6")
        Me.CustomPanel6.Name = "CustomPanel6"
        Me.CustomPanel6.Tag = "ChangeColorDark"
        '
        'lblUsersHeader
        '
        Me.lblUsersHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblUsersHeader.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.lblUsersHeader, "lblUsersHeader")
        Me.lblUsersHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUsersHeader.Name = "lblUsersHeader"
        Me.lblUsersHeader.Tag = "ChangeColorDark"
        '
        'pnlUserProfileSelection
        '
        Me.pnlUserProfileSelection.Controls.Add(Me.Label1)
        Me.pnlUserProfileSelection.Controls.Add(Me.cboUserProfiles)
        resources.ApplyResources(Me.pnlUserProfileSelection, "pnlUserProfileSelection")
        Me.pnlUserProfileSelection.Name = "pnlUserProfileSelection"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cboUserProfiles
        '
        resources.ApplyResources(Me.cboUserProfiles, "cboUserProfiles")
        Me.cboUserProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserProfiles.FormattingEnabled = True
        Me.cboUserProfiles.Name = "cboUserProfiles"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtSearch)
        Me.Panel2.Controls.Add(Me.btnSearchGo)
        Me.Panel2.Controls.Add(Me.btnSearchClr)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'txtSearch
        '
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.ForeColor = System.Drawing.Color.DimGray
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Tag = "SKIP HIGHLIGHTING"
        '
        'btnSearchGo
        '
        resources.ApplyResources(Me.btnSearchGo, "btnSearchGo")
        Me.btnSearchGo.BackColor = System.Drawing.Color.Transparent
        Me.btnSearchGo.Name = "btnSearchGo"
        Me.btnSearchGo.UseVisualStyleBackColor = False
        '
        'btnSearchClr
        '
        resources.ApplyResources(Me.btnSearchClr, "btnSearchClr")
        Me.btnSearchClr.BackColor = System.Drawing.Color.Transparent
        Me.btnSearchClr.Name = "btnSearchClr"
        Me.btnSearchClr.UseVisualStyleBackColor = False
        '
        'tsPageNav
        '
        resources.ApplyResources(Me.tsPageNav, "tsPageNav")
        Me.tsPageNav.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsPageNav.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripNavFirst, Me.ToolStripNavBack, Me.ToolStripTextBoxCurrentRecord, Me.ToolStripNavLabel, Me.ToolStripNavNext, Me.ToolStripNavLast})
        Me.tsPageNav.Name = "tsPageNav"
        '
        'ToolStripNavFirst
        '
        Me.ToolStripNavFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripNavFirst, "ToolStripNavFirst")
        Me.ToolStripNavFirst.Name = "ToolStripNavFirst"
        '
        'ToolStripNavBack
        '
        Me.ToolStripNavBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripNavBack, "ToolStripNavBack")
        Me.ToolStripNavBack.Name = "ToolStripNavBack"
        '
        'ToolStripTextBoxCurrentRecord
        '
        resources.ApplyResources(Me.ToolStripTextBoxCurrentRecord, "ToolStripTextBoxCurrentRecord")
        Me.ToolStripTextBoxCurrentRecord.Name = "ToolStripTextBoxCurrentRecord"
        '
        'ToolStripNavLabel
        '
        Me.ToolStripNavLabel.Name = "ToolStripNavLabel"
        resources.ApplyResources(Me.ToolStripNavLabel, "ToolStripNavLabel")
        '
        'ToolStripNavNext
        '
        Me.ToolStripNavNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripNavNext, "ToolStripNavNext")
        Me.ToolStripNavNext.Name = "ToolStripNavNext"
        '
        'ToolStripNavLast
        '
        Me.ToolStripNavLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripNavLast, "ToolStripNavLast")
        Me.ToolStripNavLast.Name = "ToolStripNavLast"
        '
        'dpHost
        '
        resources.ApplyResources(Me.dpHost, "dpHost")
        Me.dpHost.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.dpHost.Name = "dpHost"
        Me.dpHost.ShowDocumentIcon = True
        '
        'ilsButtons
        '
        Me.ilsButtons.ImageStream = CType(resources.GetObject("ilsButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilsButtons.Images.SetKeyName(0, "exit_door_image.png")
        Me.ilsButtons.Images.SetKeyName(1, "user.bmp")
        '
        'cpSearch
        '
        Me.cpSearch.BackColor = System.Drawing.Color.White
        Me.cpSearch.BackColor2 = System.Drawing.SystemColors.Control
        Me.cpSearch.BorderWidth = 2
        Me.cpSearch.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.cpSearch, "cpSearch")
        Me.cpSearch.GradientMode = Ralvaria.Controls.LinearGradientMode.Vertical
        Me.cpSearch.Name = "cpSearch"
        '
        'frmHostUsers
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cpSearch)
        Me.DoubleBuffered = True
        Me.Name = "frmHostUsers"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.CustomPanel6.ResumeLayout(False)
        Me.pnlUserProfileSelection.ResumeLayout(False)
        Me.pnlUserProfileSelection.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tsPageNav.ResumeLayout(False)
        Me.tsPageNav.PerformLayout()
        Me.cpSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cpSearch As Ralvaria.Controls.CustomPanel
    Friend WithEvents lstRecords As System.Windows.Forms.ListBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tsPageNav As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripNavFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripNavBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTextBoxCurrentRecord As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripNavLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripNavNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripNavLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ilsButtons As System.Windows.Forms.ImageList
    Friend WithEvents lblAddEditFilteredOn As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearchGo As System.Windows.Forms.Button
    Friend WithEvents btnSearchClr As System.Windows.Forms.Button
    Friend WithEvents CustomPanel6 As Ralvaria.Controls.CustomPanel
    Public WithEvents lblUsersHeader As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dpHost As WeifenLuo.WinFormsUI.Docking.DockPanel
    Friend WithEvents pnlUserProfileSelection As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboUserProfiles As System.Windows.Forms.ComboBox
End Class
