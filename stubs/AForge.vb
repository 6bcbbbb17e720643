' Stand-in for AForge.Video and AForge.Video.DirectShow (camera capture), which no registry serves.
' A capture device is an image file: its moniker is the file's path and its frames are that image,
' delivered on a timer thread as a real device delivers them.
Imports System.IO

Namespace AForge.Video
    Public Delegate Sub NewFrameEventHandler(sender As Object, eventArgs As NewFrameEventArgs)

    Public Class NewFrameEventArgs : Inherits EventArgs
        Public ReadOnly Property Frame As Bitmap
        Public Sub New(frame As Bitmap)
            Me.Frame = frame
        End Sub
    End Class
End Namespace

Namespace AForge.Video.DirectShow
    Public Class VideoCapabilities
        Public ReadOnly Property FrameSize As Size
        ''' <summary>
        ''' Fixed at 10 fps here, matching Start's 100 ms timer; AForge reports the device's own
        ''' rate.
        ''' </summary>
        Public ReadOnly Property AverageFrameRate As Integer = 10
        Public Sub New(sz As Size)
            FrameSize = sz
        End Sub
        Public Overrides Function ToString() As String
            Return FrameSize.Width & " x " & FrameSize.Height & ", " & AverageFrameRate & " fps"
        End Function
    End Class

    Public Enum FilterCategory
        VideoInputDevice = 0
    End Enum

    Public Class FilterInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property MonikerString As String
        Public Sub New(sMoniker As String)
            MonikerString = sMoniker
            Name = Path.GetFileNameWithoutExtension(sMoniker)
        End Sub
    End Class

    ''' <summary>The capture devices: the image files in the folder named by XPE_CAMERA_DIR.</summary>
    Public Class FilterInfoCollection : Inherits List(Of FilterInfo)
        ''' <summary>
        ''' The category is ignored here; AForge takes a category Guid and lists the DirectShow
        ''' devices in it.
        ''' </summary>
        Public Sub New(category As FilterCategory)
            Dim sDir = Environment.GetEnvironmentVariable("XPE_CAMERA_DIR")
            If String.IsNullOrEmpty(sDir) OrElse Not Directory.Exists(sDir) Then Return
            For Each f In Directory.GetFiles(sDir).OrderBy(Function(s) s)
                If {".png", ".jpg", ".jpeg", ".bmp"}.Contains(Path.GetExtension(f).ToLower) Then Add(New FilterInfo(f))
            Next
        End Sub
    End Class

    Public Class VideoCaptureDevice
        Public Event NewFrame As NewFrameEventHandler
        Public ReadOnly Property Source As String
        Public Property VideoResolution As VideoCapabilities
        Private m_Timer As Threading.Timer

        Public Sub New(deviceMoniker As String)
            Source = deviceMoniker
        End Sub

        Public ReadOnly Property VideoCapabilities As VideoCapabilities()
            Get
                If Not File.Exists(Source) Then Return {}
                Using img = Image.FromFile(Source)
                    Return {New VideoCapabilities(img.Size)}
                End Using
            End Get
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return m_Timer IsNot Nothing
            End Get
        End Property

        Public Sub Start()
            If m_Timer Is Nothing Then m_Timer = New Threading.Timer(AddressOf DeliverFrame, Nothing, 0, 100)
        End Sub

        Public Sub [Stop]()
            If m_Timer IsNot Nothing Then m_Timer.Dispose()
            m_Timer = Nothing
        End Sub

        Private Sub DeliverFrame(state As Object)
            ' Errors are swallowed here, so an unreadable file just gives no frame; AForge reports
            ' capture errors through its VideoSourceError event.
            Try
                Using frame As New Bitmap(Source)
                    RaiseEvent NewFrame(Me, New NewFrameEventArgs(frame))
                End Using
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
