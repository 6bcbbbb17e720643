<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLogin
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
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.btnServiceSetup = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblUserName.Location = New System.Drawing.Point(20, 23)
        Me.lblUserName.Size = New System.Drawing.Size(80, 20)
        Me.lblUserName.Text = "User name:"
        Me.txtUserName.Location = New System.Drawing.Point(105, 20)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(200, 20)
        Me.txtUserName.TabIndex = 0
        Me.lblPassword.Location = New System.Drawing.Point(20, 53)
        Me.lblPassword.Size = New System.Drawing.Size(80, 20)
        Me.lblPassword.Text = "Password:"
        Me.txtPassword.Location = New System.Drawing.Point(105, 50)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.UseSystemPasswordChar = True
        Me.btnLogin.Location = New System.Drawing.Point(105, 85)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(95, 25)
        Me.btnLogin.TabIndex = 2
        Me.btnLogin.Text = "Log in"
        Me.btnServiceSetup.Location = New System.Drawing.Point(210, 85)
        Me.btnServiceSetup.Name = "btnServiceSetup"
        Me.btnServiceSetup.Size = New System.Drawing.Size(95, 25)
        Me.btnServiceSetup.TabIndex = 3
        Me.btnServiceSetup.Text = "Service Setup"
        Me.lblStatus.Location = New System.Drawing.Point(20, 122)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(285, 35)
        Me.lblStatus.Text = "Status: not connected"
        Me.AcceptButton = Me.btnLogin
        Me.ClientSize = New System.Drawing.Size(330, 165)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblUserName, Me.txtUserName, Me.lblPassword, Me.txtPassword, Me.btnLogin, Me.btnServiceSetup, Me.lblStatus})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XPressEntry Client Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnServiceSetup As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
