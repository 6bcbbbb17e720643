Namespace Global.XPressEntryForms

    ''' <summary>Crops a picture to a rectangle dragged over it.</summary>
    Public Class frmCropImage
        Inherits Form

        Friend picImage As New PictureBox With {.SizeMode = PictureBoxSizeMode.StretchImage, .Location = New Point(10, 10)}
        Friend btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        ''' <summary>The dragged rectangle, in the shown picture's pixels.</summary>
        Friend m_rcCrop As Rectangle
        Private m_ptStart As Point
        Private m_bSquare As Boolean

        Public Sub New()
            Controls.AddRange({picImage, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Text = "Drag a rectangle to crop to"
            ' A new press clears the previous rectangle. A click with no drag therefore leaves an
            ' empty rectangle, and OK returns the whole image.
            AddHandler picImage.MouseDown, Sub(s, e)
                                               m_ptStart = e.Location
                                               m_rcCrop = Rectangle.Empty
                                           End Sub
            AddHandler picImage.MouseMove, Sub(s, e) If e.Button = MouseButtons.Left Then SetCropCorner(e.Location)
            ' The frame is drawn in the picture box's own coordinates, the same ones m_rcCrop is
            ' kept in.
            AddHandler picImage.Paint, Sub(s, e) If m_rcCrop.Width > 0 Then e.Graphics.DrawRectangle(Pens.Red, m_rcCrop)
        End Sub

        ''' <summary>The rectangle from the drag's start to pt, made square with the shorter side when asked.</summary>
        Friend Sub SetCropCorner(pt As Point)
            ' Absolute distances let the drag go in any direction from its start.
            Dim w = Math.Abs(pt.X - m_ptStart.X), h = Math.Abs(pt.Y - m_ptStart.Y)
            If m_bSquare Then
                w = Math.Min(w, h)
                h = w
            End If
            ' The rectangle starts at whichever corner is up and left, and is clipped to the
            ' picture box. Dragging from (100,100) to (40,130) square gives w = h = 30 and the
            ' rectangle (70,100,30,30).
            m_rcCrop = Rectangle.Intersect(New Rectangle(If(pt.X < m_ptStart.X, m_ptStart.X - w, m_ptStart.X), If(pt.Y < m_ptStart.Y, m_ptStart.Y - h, m_ptStart.Y), w, h),
                                           New Rectangle(Point.Empty, picImage.Size))
            picImage.Invalidate()
        End Sub

        ''' <summary>
        ''' Shows img fitted to at most 640 x 480; OK gives the dragged part of it, or img itself when
        ''' nothing was dragged; Cancel gives Nothing. bSquare keeps the rectangle square.
        ''' </summary>
        Public Function GetCroppedImage(img As Image, bSquare As Boolean) As Bitmap
            m_bSquare = bSquare
            ' The scale is at most 1, so small images are shown at their own size and never
            ' enlarged. A 1280 x 720 image gets min(0.5, 0.667) = 0.5 and shows at 640 x 360.
            Dim dScale = Math.Min(1.0, Math.Min(640 / img.Width, 480 / img.Height))
            picImage.Size = New Size(CInt(img.Width * dScale), CInt(img.Height * dScale))
            picImage.Image = img
            btnOK.SetBounds(picImage.Right - 160, picImage.Bottom + 10, 75, 25)
            btnCancel.SetBounds(picImage.Right - 75, picImage.Bottom + 10, 75, 25)
            ' The client area is at least 180 pixels wide, and leaves 45 pixels below the picture
            ' for the buttons.
            ClientSize = New Size(Math.Max(picImage.Right, 170) + 10, picImage.Bottom + 45)
            If ShowDialog() <> DialogResult.OK Then Return Nothing
            ' A rectangle under 2 pixels on either side counts as no crop. The same image object
            ' is returned, and a caller can tell that by comparing references.
            If m_rcCrop.Width < 2 OrElse m_rcCrop.Height < 2 Then Return img
            ' Dividing by the scale maps the rectangle back to the source image's pixels.
            ' (70,100,30,30) at scale 0.5 becomes (140,200,60,60).
            Dim rcSource As New Rectangle(CInt(m_rcCrop.X / dScale), CInt(m_rcCrop.Y / dScale), CInt(m_rcCrop.Width / dScale), CInt(m_rcCrop.Height / dScale))
            Dim bmp As New Bitmap(rcSource.Width, rcSource.Height)
            Using g = Graphics.FromImage(bmp)
                ' Only the source rectangle is copied, at full resolution, into a new bitmap that
                ' the caller receives.
                g.DrawImage(img, New Rectangle(Point.Empty, bmp.Size), rcSource, GraphicsUnit.Pixel)
            End Using
            Return bmp
        End Function
    End Class

End Namespace
