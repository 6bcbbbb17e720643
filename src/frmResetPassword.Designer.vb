<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResetPassword
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResetPassword))
        Me.btnConfirmResetPassword = New System.Windows.Forms.Button()
        Me.lblInvalidPassword = New System.Windows.Forms.Label()
        Me.lblEnterPassword = New System.Windows.Forms.Label()
        Me.lblConfirmPassword = New System.Windows.Forms.Label()
        Me.txtNewPassword = New System.Windows.Forms.TextBox()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.lblExpiredMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnConfirmResetPassword
        '
        Me.btnConfirmResetPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirmResetPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirmResetPassword.Location = New System.Drawing.Point(60, 3)
        Me.btnConfirmResetPassword.Name = "btnConfirmResetPassword"
        Me.btnConfirmResetPassword.Size = New System.Drawing.Size(202, 35)
        Me.btnConfirmResetPassword.TabIndex = 3
        Me.btnConfirmResetPassword.Text = "Confirm"
        Me.btnConfirmResetPassword.UseVisualStyleBackColor = True
        '
        'lblInvalidPassword
        '
        Me.lblInvalidPassword.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblInvalidPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblInvalidPassword.ForeColor = System.Drawing.Color.Red
        Me.lblInvalidPassword.Location = New System.Drawing.Point(0, 41)
        Me.lblInvalidPassword.Name = "lblInvalidPassword"
        Me.lblInvalidPassword.Size = New System.Drawing.Size(327, 59)
        Me.lblInvalidPassword.TabIndex = 99
        Me.lblInvalidPassword.Text = "Passwords do not match."
        Me.lblInvalidPassword.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblInvalidPassword.Visible = False
        '
        'lblEnterPassword
        '
        Me.lblEnterPassword.AutoSize = True
        Me.lblEnterPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.lblEnterPassword.Location = New System.Drawing.Point(3, 0)
        Me.lblEnterPassword.Name = "lblEnterPassword"
        Me.lblEnterPassword.Size = New System.Drawing.Size(138, 17)
        Me.lblEnterPassword.TabIndex = 6
        Me.lblEnterPassword.Text = "Enter New Password"
        '
        'lblConfirmPassword
        '
        Me.lblConfirmPassword.AutoSize = True
        Me.lblConfirmPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.lblConfirmPassword.Location = New System.Drawing.Point(3, 29)
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        Me.lblConfirmPassword.Size = New System.Drawing.Size(152, 17)
        Me.lblConfirmPassword.TabIndex = 7
        Me.lblConfirmPassword.Text = "Confirm New Password"
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.txtNewPassword.Location = New System.Drawing.Point(166, 3)
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(158, 23)
        Me.txtNewPassword.TabIndex = 1
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConfirmPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.txtConfirmPassword.Location = New System.Drawing.Point(166, 32)
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(158, 23)
        Me.txtConfirmPassword.TabIndex = 2
        '
        'lblExpiredMessage
        '
        Me.lblExpiredMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExpiredMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.25!)
        Me.lblExpiredMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblExpiredMessage.Name = "lblExpiredMessage"
        Me.lblExpiredMessage.Size = New System.Drawing.Size(327, 73)
        Me.lblExpiredMessage.TabIndex = 100
        Me.lblExpiredMessage.Text = "Your password needs to be updated. Please create a new password."
        Me.lblExpiredMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.txtNewPassword, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtConfirmPassword, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblEnterPassword, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblConfirmPassword, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 73)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(327, 87)
        Me.TableLayoutPanel1.TabIndex = 101
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnConfirmResetPassword)
        Me.pnlBottom.Controls.Add(Me.lblInvalidPassword)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 160)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(327, 100)
        Me.pnlBottom.TabIndex = 102
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblExpiredMessage)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(327, 73)
        Me.pnlTop.TabIndex = 103
        '
        'frmResetPassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 260)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmResetPassword"
        Me.Text = "Reset Password"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnConfirmResetPassword As Button
    Friend WithEvents lblInvalidPassword As Label
    Friend WithEvents lblEnterPassword As Label
    Friend WithEvents lblConfirmPassword As Label
    Friend WithEvents txtNewPassword As TextBox
    Friend WithEvents txtConfirmPassword As TextBox
    Friend WithEvents lblExpiredMessage As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pnlBottom As Panel
    Friend WithEvents pnlTop As Panel
End Class
