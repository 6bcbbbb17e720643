<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMDIHost
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SwitchViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServiceSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsslStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlError = New System.Windows.Forms.Panel()
        Me.rtbErrorMessage = New System.Windows.Forms.RichTextBox()
        Me.btnCloseError = New System.Windows.Forms.Button()
        Me.DockPanel1 = New WeifenLuo.WinFormsUI.Docking.DockPanel()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlError.SuspendLayout()
        Me.SuspendLayout()
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SwitchViewToolStripMenuItem, Me.ServiceSetupToolStripMenuItem, Me.UserToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.SwitchViewToolStripMenuItem.Name = "SwitchViewToolStripMenuItem"
        Me.SwitchViewToolStripMenuItem.Text = "Switch View"
        Me.ServiceSetupToolStripMenuItem.Name = "ServiceSetupToolStripMenuItem"
        Me.ServiceSetupToolStripMenuItem.Text = "Service Setup"
        Me.UserToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.UserToolStripMenuItem.Name = "UserToolStripMenuItem"
        Me.UserToolStripMenuItem.Text = "User:"
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslStatus})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.tsslStatus.Name = "tsslStatus"
        Me.tsslStatus.Text = "Status: not connected"
        Me.pnlError.Controls.Add(Me.rtbErrorMessage)
        Me.pnlError.Controls.Add(Me.btnCloseError)
        Me.pnlError.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(900, 60)
        Me.pnlError.Visible = False
        Me.rtbErrorMessage.BackColor = System.Drawing.Color.MistyRose
        Me.rtbErrorMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbErrorMessage.Name = "rtbErrorMessage"
        Me.rtbErrorMessage.ReadOnly = True
        Me.btnCloseError.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCloseError.Name = "btnCloseError"
        Me.btnCloseError.Size = New System.Drawing.Size(60, 60)
        Me.btnCloseError.Text = "Close"
        Me.DockPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockPanel1.DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow
        Me.DockPanel1.Name = "DockPanel1"
        Me.DockPanel1.Theme = New DockThemeStandIn.PlainTheme()
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.Controls.Add(Me.DockPanel1)
        Me.Controls.Add(Me.pnlError)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMDIHost"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XPressEntry Client"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlError.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SwitchViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServiceSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents rtbErrorMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnCloseError As System.Windows.Forms.Button
    Friend WithEvents DockPanel1 As WeifenLuo.WinFormsUI.Docking.DockPanel
End Class
