<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmServiceSetup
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
        Me.lblMachineName = New System.Windows.Forms.Label()
        Me.txtMachineName = New System.Windows.Forms.TextBox()
        Me.lblCertificateIdentity = New System.Windows.Forms.Label()
        Me.txtCertificateIdentity = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblMachineName.Location = New System.Drawing.Point(20, 23)
        Me.lblMachineName.Size = New System.Drawing.Size(145, 20)
        Me.lblMachineName.Text = "Service machine name:"
        Me.txtMachineName.Location = New System.Drawing.Point(170, 20)
        Me.txtMachineName.Name = "txtMachineName"
        Me.txtMachineName.Size = New System.Drawing.Size(200, 20)
        Me.txtMachineName.TabIndex = 0
        Me.lblCertificateIdentity.Location = New System.Drawing.Point(20, 53)
        Me.lblCertificateIdentity.Size = New System.Drawing.Size(145, 20)
        Me.lblCertificateIdentity.Text = "Certificate identity:"
        Me.txtCertificateIdentity.Location = New System.Drawing.Point(170, 50)
        Me.txtCertificateIdentity.Name = "txtCertificateIdentity"
        Me.txtCertificateIdentity.Size = New System.Drawing.Size(200, 20)
        Me.txtCertificateIdentity.TabIndex = 1
        Me.btnSave.Location = New System.Drawing.Point(170, 85)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(95, 25)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        Me.lblStatus.Location = New System.Drawing.Point(20, 122)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(350, 35)
        Me.lblStatus.Text = "Status: not connected"
        Me.AcceptButton = Me.btnSave
        Me.ClientSize = New System.Drawing.Size(395, 165)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblMachineName, Me.txtMachineName, Me.lblCertificateIdentity, Me.txtCertificateIdentity, Me.btnSave, Me.lblStatus})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmServiceSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Service Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lblMachineName As System.Windows.Forms.Label
    Friend WithEvents txtMachineName As System.Windows.Forms.TextBox
    Friend WithEvents lblCertificateIdentity As System.Windows.Forms.Label
    Friend WithEvents txtCertificateIdentity As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
