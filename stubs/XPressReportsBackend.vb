' Stand-in for the reports service's badge rendering (XPressReportsBackend): a badge layout from the
' badge_layouts table is drawn with GDI+ and printed through WinForms printing.
Imports System.Drawing.Printing
Imports XPressEntryAPIServiceInterface

Namespace XPressReportsBackend

    Public Module modBadgeRendering
        ''' <summary>Pixels a hundredth of an inch: badges are drawn at 300 dpi.</summary>
        Private Const SCALE As Integer = 3

        ''' <summary>Whether the badge layouts can be read and drawn.</summary>
        Public Function CheckBadgeRendering(ByRef sErr As String) As Boolean
            Try
                XPEDatabase.Query("SELECT COUNT(*) FROM badge_layouts")
                Using g = Graphics.FromImage(New Bitmap(1, 1))
                End Using
                Return True
            Catch ex As Exception
                sErr = "Badges can't be drawn: " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The user's badge drawn with the layout: each "field,x,y" line writes the user's or badge's
        ''' field (a word that is neither is written as it stands), and the user's picture fills the
        ''' picture rectangle. Nothing, with sErr saying why, when the layout or user is missing.
        ''' </summary>
        Public Function RenderBadge(iBadgeLayoutId As Integer, iBadgeID As Integer, iUserID As Integer, ByRef sErr As String) As Bitmap
            Dim layouts = XPEDatabase.Query("SELECT * FROM badge_layouts WHERE id = @p0 AND deleted_at IS NULL", iBadgeLayoutId)
            Dim users = XPEDatabase.Query("SELECT u.*, b.badge_no, b.facility_code, b.activation_date, b.expiration_date, b.badge_field_data_1, " &
                "b.badge_field_data_2, b.badge_field_data_3, c.name AS company, p.picture FROM users u LEFT JOIN badges b ON b.id = @p1 " &
                "LEFT JOIN companies c ON c.id = u.company_id LEFT JOIN pictures p ON p.id = u.picture_id WHERE u.id = @p0", iUserID, iBadgeID)
            If layouts.Rows.Count = 0 Then
                sErr = "Badge layout " & iBadgeLayoutId & " not found"
                Return Nothing
            ElseIf users.Rows.Count = 0 Then
                sErr = "User " & iUserID & " not found"
                Return Nothing
            End If
            Dim lay = layouts.Rows(0), u = users.Rows(0)
            Dim bmp As New Bitmap(CInt(lay("width")) * SCALE, CInt(lay("height")) * SCALE)
            bmp.SetResolution(100 * SCALE, 100 * SCALE)
            Using g = Graphics.FromImage(bmp), fnt As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Pixel)
                g.Clear(Color.White)
                g.ScaleTransform(SCALE, SCALE)
                g.DrawRectangle(Pens.Gray, 0, 0, CInt(lay("width")) - 1, CInt(lay("height")) - 1)
                If Not IsDBNull(u("picture")) AndAlso CInt(lay("picture_w")) > 0 Then
                    Using pic = Ralvaria.Forms.ByteArrayToImage(CType(u("picture"), Byte()))
                        g.DrawImage(pic, CInt(lay("picture_x")), CInt(lay("picture_y")), CInt(lay("picture_w")), CInt(lay("picture_h")))
                    End Using
                End If
                For Each sLine In CStr(lay("fields")).Split({vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                    Dim a = sLine.Split(","c)
                    Dim v As Object = If(users.Columns.Contains(a(0).Trim()), u(a(0).Trim()), a(0).Trim())
                    Dim sText = If(TypeOf v Is Date, CDate(v).ToShortDateString(), If(IsDBNull(v), "", CStr(v)))
                    g.DrawString(sText, fnt, Brushes.Black, CSng(a(1)), CSng(a(2)))
                Next
            End Using
            Return bmp
        End Function

        ''' <summary>
        ''' Draws the badge and prints it at its size at the top left of the page's margins, with ps
        ''' (Nothing: the default printer's settings).
        ''' </summary>
        Public Function PrintBadge(iBadgeLayoutId As Integer, iBadgeID As Integer, iUserID As Integer, ps As PageSettings, ByRef sErr As String) As Boolean
            Try
                Using bmp = RenderBadge(iBadgeLayoutId, iBadgeID, iUserID, sErr), doc As New PrintDocument
                    If bmp Is Nothing Then Return False
                    doc.DocumentName = "Badge"
                    doc.PrintController = New StandardPrintController
                    If ps IsNot Nothing Then
                        doc.PrinterSettings = ps.PrinterSettings
                        doc.DefaultPageSettings = ps
                    End If
                    AddHandler doc.PrintPage, Sub(s, e) e.Graphics.DrawImage(bmp, New Rectangle(e.MarginBounds.Location, New Size(bmp.Width \ SCALE, bmp.Height \ SCALE)))
                    doc.Print()
                End Using
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function
    End Module

End Namespace
