''' <summary>
''' The main window: the pages dock in DockPanel1 as document tabs; the Switch View menu opens them.
''' </summary>
Public Class frmMDIHost

    Private Sub frmMDIHost_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLoggedInInfo(UserToolStripMenuItem)
    End Sub

    Public Sub UpdateServiceStatus(bConnected As Boolean, sMsg As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of Boolean, String)(AddressOf UpdateServiceStatus), bConnected, sMsg)
            Return
        End If
        tsslStatus.Text = "Status: " & If(bConnected, "connected", "not connected") & If(String.IsNullOrEmpty(sMsg), "", " - " & sMsg)
    End Sub

    Public Sub OpenErrorMsg(sMsg As String, logType As Ralvaria.Utilities.Logging.LOG_TYPE)
        rtbErrorMessage.Text = sMsg
        pnlError.Visible = True
    End Sub

    Public Sub CloseErrorMsg()
        pnlError.Visible = False
    End Sub

    Public Sub ShowErrorMessage(smsg As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf ShowErrorMessage), smsg)
            Return
        End If
        OpenErrorMsg(smsg, Ralvaria.Utilities.Logging.LOG_TYPE.ERROR)
    End Sub

    Private m_frmAlarmPopup As Form

    ''' <summary>
    ''' Shows the new-alarm count by source in a small window at the lower right, which a click
    ''' closes; a later notification replaces its text. Comes on the poll's thread.
    ''' </summary>
    Public Sub ShowAlarmNotificationPopup(notifications As List(Of AlarmNotificationData))
        If InvokeRequired Then
            BeginInvoke(New Action(Of List(Of AlarmNotificationData))(AddressOf ShowAlarmNotificationPopup), notifications)
            Return
        End If
        If m_frmAlarmPopup Is Nothing OrElse m_frmAlarmPopup.IsDisposed Then
            m_frmAlarmPopup = New Form With {.Text = "New Alarms", .FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False,
                                             .StartPosition = FormStartPosition.Manual, .Size = New Size(260, 140), .Owner = Me}
            Dim lbl As New Label With {.Dock = DockStyle.Fill, .BackColor = Color.LightYellow, .Padding = New Padding(8)}
            AddHandler lbl.Click, Sub() m_frmAlarmPopup.Close()
            m_frmAlarmPopup.Controls.Add(lbl)
        End If
        m_frmAlarmPopup.Controls(0).Text = GetAlarmPopupMessage(notifications)
        m_frmAlarmPopup.Location = New Point(Right - 270, Bottom - 170)
        m_frmAlarmPopup.Show()
    End Sub

    ''' <summary>Prints the report's lines on the default printer, titled by its first line; a failure shows in the error box.</summary>
    Public Sub PrintLocalReport(smsg As String)
        Dim asLines = smsg.Replace(vbCr, "").Split(CChar(vbLf))
        Dim iLine = 0
        Try
            Using doc As New Printing.PrintDocument With {.DocumentName = asLines(0)}, fnt10 As New Font(FontFamily.GenericMonospace, 10)
                Dim fnt = fnt10
                AddHandler doc.PrintPage, Sub(sender, e)
                                              ' Drawn in points: in hundredths of an inch, Mono draws text larger than it
                                              ' measures it. The margins are converted, and the font shrinks until the widest
                                              ' line fits between them.
                                              e.Graphics.PageUnit = GraphicsUnit.Point
                                              Dim rcMargins As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
                                              Dim sngWidest = asLines.Max(Function(s) e.Graphics.MeasureString(s, fnt).Width)
                                              If sngWidest > rcMargins.Width Then fnt = New Font(fnt.FontFamily, fnt.Size * rcMargins.Width / sngWidest)
                                              Dim y = rcMargins.Top
                                              While iLine < asLines.Length AndAlso y + fnt.GetHeight(e.Graphics) <= rcMargins.Bottom
                                                  e.Graphics.DrawString(asLines(iLine), fnt, Brushes.Black, rcMargins.Left, y)
                                                  y += fnt.GetHeight(e.Graphics)
                                                  iLine += 1
                                              End While
                                              e.HasMorePages = iLine < asLines.Length
                                          End Sub
                doc.Print()
                If fnt IsNot fnt10 Then fnt.Dispose()
            End Using
        Catch ex As Exception
            ShowErrorMessage("Could not print the report: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The pages open when the window closes are the layout of the next sign-in.</summary>
    Private Sub frmMDIHost_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SavePanelLocationsToMySettings()
    End Sub

    Private Sub btnCloseError_Click(sender As Object, e As EventArgs) Handles btnCloseError.Click
        modGuard.CloseErrorMsg()
    End Sub

    Private Sub ServiceSetupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServiceSetupToolStripMenuItem.Click
        ShowForm(GUARD_PAGES.SERVICE_SETUP)
    End Sub
End Class
