' Stand-in for the Ralvaria.Forms and Ralvaria.Controls libraries (list items, images, input box,
' control cloning, the rounded gradient panel), which no registry serves.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Namespace Ralvaria.Forms

    Public Class ItemWithID
        Public Property ID As Integer
        Public Property Name As String

        Public Sub New(sName As String, iID As Integer)
            Name = sName
            ID = iID
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>The id of the selected item (an ItemWithID or a data model), or oDefault.</summary>
        Public Shared Function GetComboIDValue(cbo As ComboBox, oDefault As Object) As Integer
            Dim o As Object = cbo.SelectedItem
            If o Is Nothing Then Return oDefault
            Return o.ID
        End Function

        Public Shared Sub SetComboEntryListBox(lst As ListBox, iID As Integer, bRaiseOnly As Boolean)
            For i = 0 To lst.Items.Count - 1
                If CType(lst.Items(i), ItemWithID).ID = iID Then
                    lst.SelectedIndex = i
                    Return
                End If
            Next
        End Sub
    End Class

    Public Module modFormFunctions
        Public Sub SetFocusToTextBox(txt As TextBox)
            txt.Focus()
            txt.SelectAll()
        End Sub
    End Module

    Public Module modImageProcessing
        ''' <summary>Shows img in pic, fitted into rect with its aspect kept.</summary>
        Public Sub setImageIntoPicRect(img As Image, pic As PictureBox, rect As Rectangle)
            Dim scale = Math.Min(rect.Width / img.Width, rect.Height / img.Height)
            Dim w = CInt(img.Width * scale), h = CInt(img.Height * scale)
            pic.SizeMode = PictureBoxSizeMode.StretchImage
            pic.Bounds = New Rectangle(rect.Left + (rect.Width - w) \ 2, rect.Top + (rect.Height - h) \ 2, w, h)
            pic.Image = img
        End Sub

        Public Sub ClearPictureBox(pic As PictureBox)
            pic.Image = Nothing
        End Sub

        Public Sub CopyImageToClipboard(pic As PictureBox, txt As TextBox, fnt As Font, sMsg As String)
            If pic.Image Is Nothing Then Return
            Clipboard.SetImage(pic.Image)
            txt.Font = fnt
            txt.Text = sMsg
        End Sub

        Public Function ByteArrayToImage(b As Byte()) As Image
            Using ms As New MemoryStream(b)
                Return New Bitmap(Image.FromStream(ms))
            End Using
        End Function

        Public Function ConvertImageToByteArray(img As Image) As Byte()
            Using ms As New MemoryStream
                img.Save(ms, ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>A JPEG copy no larger than iMaxSize pixels a side (by default one small enough to store); bSquare crops it to a centred square first.</summary>
        Public Function ConvertPictureToThumbnail(b As Byte(), Optional iMaxSize As Integer = 640, Optional iQuality As Integer = 75, Optional bSquare As Boolean = False) As Byte()
            Using src = ByteArrayToImage(b)
                Dim crop As New Rectangle(0, 0, src.Width, src.Height)
                If bSquare Then
                    Dim side = Math.Min(src.Width, src.Height)
                    crop = New Rectangle((src.Width - side) \ 2, (src.Height - side) \ 2, side, side)
                End If
                Dim scale = Math.Min(1.0, iMaxSize / Math.Max(crop.Width, crop.Height))
                Using bmp As New Bitmap(Math.Max(1, CInt(crop.Width * scale)), Math.Max(1, CInt(crop.Height * scale)))
                    Using g = Graphics.FromImage(bmp)
                        g.DrawImage(src, New Rectangle(0, 0, bmp.Width, bmp.Height), crop, GraphicsUnit.Pixel)
                    End Using
                    Dim enc = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                    Dim ps As New EncoderParameters(1)
                    ps.Param(0) = New EncoderParameter(Encoder.Quality, CLng(iQuality))
                    Using ms As New MemoryStream
                        bmp.Save(ms, enc, ps)
                        Return ms.ToArray()
                    End Using
                End Using
            End Using
        End Function
    End Module

    Public Class ControlFactory
        ''' <summary>
        ''' A new control of the same type with the template's designer-set properties (look, place,
        ''' tag) and its name; children are not cloned.
        ''' </summary>
        Public Shared Function CloneCtrl(ctr As Control) As Control
            Dim c = CType(Activator.CreateInstance(ctr.GetType()), Control)
            For Each pd As ComponentModel.PropertyDescriptor In ComponentModel.TypeDescriptor.GetProperties(ctr, {ComponentModel.BrowsableAttribute.Yes})
                If Not pd.IsReadOnly AndAlso pd.ShouldSerializeValue(ctr) Then pd.SetValue(c, pd.GetValue(ctr))
            Next
            c.Name = ctr.Name
            Return c
        End Function
    End Class

    Public Class frmInputBox : Inherits Form
        Private txtInput As New TextBox
        Private lblPrompt As New Label

        ''' <summary>Asks for one line of text; result is OK or Cancel, and Cancel gives "".</summary>
        Public Shared Function ShowInputForm(sPrompt As String, bPassword As Boolean, sTitle As String, sDefault As String, ByRef result As DialogResult,
                                             iWidth As Integer, iHeight As Integer, iLeft As Integer, iTop As Integer) As String
            Using frm As New frmInputBox
                frm.Text = sTitle
                frm.ClientSize = New Size(iWidth, iHeight)
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.StartPosition = If(iTop < 0, FormStartPosition.CenterParent, FormStartPosition.Manual)
                frm.Location = New Point(iLeft, Math.Max(iTop, 0))
                frm.lblPrompt.SetBounds(10, 10, iWidth - 20, 20)
                frm.lblPrompt.Text = sPrompt
                frm.txtInput.SetBounds(10, 35, iWidth - 20, 20)
                frm.txtInput.Text = sDefault
                frm.txtInput.UseSystemPasswordChar = bPassword
                Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Name = "btnOK"}
                Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
                btnOK.SetBounds(iWidth - 170, iHeight - 35, 75, 25)
                btnCancel.SetBounds(iWidth - 85, iHeight - 35, 75, 25)
                frm.Controls.AddRange({frm.lblPrompt, frm.txtInput, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                result = frm.ShowDialog()
                Return If(result = DialogResult.OK, frm.txtInput.Text, "")
            End Using
        End Function
    End Class

End Namespace

Namespace Ralvaria.Controls

    Public Enum CornerCurveMode
        None = 0
        AllSmooth = 1
    End Enum

    Public Enum LinearGradientMode
        Horizontal = 0
        Vertical = 1
    End Enum

    ''' <summary>A panel painted with a gradient from BackColor to BackColor2 and a rounded border.</summary>
    Public Class CustomPanel : Inherits Panel
        Public Property BackColor2 As Color = SystemColors.Control
        Public Property BorderWidth As Integer = 1
        Public Property Curvature As Integer
        Public Property CurveMode As CornerCurveMode
        Public Property GradientMode As LinearGradientMode

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If Width < 2 OrElse Height < 2 Then Return
            Dim rc As New Rectangle(0, 0, Width - 1, Height - 1)
            Dim mode = If(GradientMode = LinearGradientMode.Vertical, Drawing2D.LinearGradientMode.Vertical, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.Clear(If(Parent Is Nothing, SystemColors.Control, Parent.BackColor))
            Using path As New GraphicsPath, br As New LinearGradientBrush(rc, BackColor, BackColor2, mode), pen As New Pen(SystemColors.ControlDark, BorderWidth)
                Dim r = If(CurveMode = CornerCurveMode.None, 0, Math.Min(Curvature, Math.Min(rc.Width, rc.Height) \ 2))
                If r > 0 Then
                    path.AddArc(rc.Left, rc.Top, r * 2, r * 2, 180, 90)
                    path.AddArc(rc.Right - r * 2, rc.Top, r * 2, r * 2, 270, 90)
                    path.AddArc(rc.Right - r * 2, rc.Bottom - r * 2, r * 2, r * 2, 0, 90)
                    path.AddArc(rc.Left, rc.Bottom - r * 2, r * 2, r * 2, 90, 90)
                    path.CloseFigure()
                Else
                    path.AddRectangle(rc)
                End If
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                e.Graphics.FillPath(br, path)
                If BorderStyle <> BorderStyle.None Then e.Graphics.DrawPath(pen, path)
            End Using
        End Sub
    End Class

End Namespace
