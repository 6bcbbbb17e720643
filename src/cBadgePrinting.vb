Imports System.Drawing.Printing
Imports XPressEntryAPIServiceInterface

Namespace Global.XPressEntryForms

    ''' <summary>Prints badges with their profile's badge layout, on the printer settings stored in My.Settings.</summary>
    Public Class cBadgePrinting
        Public Event PrinterSettingsChanged(SerializedPrinterSetting As String)
        Private m_API As cXPressEntryAPIServiceInterface

        ''' <summary>
        ''' The stored settings are read again at each print (My.Settings.SerializedPrinterSettings, as
        ''' sSerializedPrinterSettings here), so Configure Printer and Clear Print Settings take effect at once.
        ''' </summary>
        Public Sub New(api As cXPressEntryAPIServiceInterface, sSerializedPrinterSettings As String)
            m_API = api
        End Sub

        ''' <summary>Whether the service is there and its badge layouts can be read and drawn.</summary>
        Public Function CheckDbAndDrawingViewer(ByRef sErr As String) As Boolean
            If m_API Is Nothing Then
                sErr = "Not connected to the service"
                Return False
            End If
            Return XPressReportsBackend.CheckBadgeRendering(sErr)
        End Function

        ''' <summary>A page's settings as one line: printer, landscape, paper name, width, height, margins.</summary>
        Public Function SerializePrintObject(Of T)(obj As T) As String
            Dim ps As PageSettings = CObj(obj)
            Return String.Join(vbTab, ps.PrinterSettings.PrinterName, ps.Landscape, ps.PaperSize.PaperName, ps.PaperSize.Width, ps.PaperSize.Height,
                               New MarginsConverter().ConvertToInvariantString(ps.Margins))
        End Function

        Private Function DeserializePageSettings(s As String) As PageSettings
            Dim a = s.Split(vbTab(0))
            Dim ps As New PageSettings(New PrinterSettings With {.PrinterName = a(0)})
            ps.Landscape = CBool(a(1))
            ps.PaperSize = New PaperSize(a(2), CInt(a(3)), CInt(a(4)))
            ps.Margins = New MarginsConverter().ConvertFromInvariantString(a(5))
            Return ps
        End Function

        ''' <summary>
        ''' Prints the badge with the stored printer settings; with none stored, the print dialog asks for
        ''' them first and they are reported through PrinterSettingsChanged.
        ''' </summary>
        Public Function PrepareAndPrintBadge(iBadgeLayoutId As Integer, iBadgeID As Integer, iUserID As Integer, ByRef sErr As String) As Boolean
            Dim ps As PageSettings
            If String.IsNullOrEmpty(Global.XPressEntryClient.My.Settings.SerializedPrinterSettings) Then
                Using pd As New PrintDialog
                    If pd.ShowDialog() <> DialogResult.OK Then
                        sErr = "No printer chosen"
                        Return False
                    End If
                    ps = pd.PrinterSettings.DefaultPageSettings
                End Using
                RaiseEvent PrinterSettingsChanged(SerializePrintObject(ps))
            Else
                ps = DeserializePageSettings(Global.XPressEntryClient.My.Settings.SerializedPrinterSettings)
            End If
            Return XPressReportsBackend.PrintBadge(iBadgeLayoutId, iBadgeID, iUserID, ps, sErr)
        End Function
    End Class

End Namespace
