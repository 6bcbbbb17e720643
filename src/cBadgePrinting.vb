Imports XPressEntryAPIServiceInterface

Namespace Global.XPressEntryForms

    ''' <summary>Prints badges with their profile's badge layout.</summary>
    Public Class cBadgePrinting
        Public Event PrinterSettingsChanged(SerializedPrinterSetting As String)
        Private m_API As cXPressEntryAPIServiceInterface

        Public Sub New(api As cXPressEntryAPIServiceInterface, sSerializedPrinterSettings As String)
            m_API = api
        End Sub

        Public Function CheckDbAndDrawingViewer(ByRef sErr As String) As Boolean
            If m_API Is Nothing Then sErr = "Not connected to the service"
            Return m_API IsNot Nothing
        End Function

        Public Function SerializePrintObject(Of T)(obj As T) As String
            Throw New NotImplementedException("issue 3")
        End Function

        Public Function PrepareAndPrintBadge(iBadgeLayoutId As Integer, iBadgeID As Integer, iUserID As Integer, ByRef sErr As String) As Boolean
            Throw New NotImplementedException("issue 3")
        End Function
    End Class

End Namespace
