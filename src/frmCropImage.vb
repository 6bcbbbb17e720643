Namespace Global.XPressEntryForms

    ''' <summary>Crops a picture to a rectangle dragged over it.</summary>
    Public Class frmCropImage
        Inherits Form

        Public Function GetCroppedImage(img As Image, bSquare As Boolean) As Bitmap
            Throw New NotImplementedException("issue 3")
        End Function
    End Class

End Namespace
