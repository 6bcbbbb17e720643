' Stand-in for the XPressEntry, XPEApplicationServiceInterface and XPressReports client
' libraries, which no registry serves. The reports service is not rebuilt: its client does nothing.
Imports Ralvaria.Models
Imports Ralvaria.Authentication

Namespace XPressEntry
    Public Module modXPEDataTypes
        Public Enum CONNECTION_STATUS
            CONNECTED = 0
            DISCONNECTED = 1
            ERR_OTHER = 2
        End Enum
    End Module

    Public Interface IXPressEntryAPI
        Function GetSettingsData() As SettingsData
        Function GetDataObject(adt As modXPEModelDataTypes.ApplicationDataTypes, iID As Integer, ByRef sErr As String) As BaseData
        Function UpdateOrCreateDataObject(obj As BaseData, ByRef sErr As String) As Boolean
    End Interface
End Namespace

Namespace XPEApplicationServiceInterface
    Public Enum XPE_API_CLIENT
        GuardClient = 0
    End Enum
End Namespace

Namespace XPressReports
    Public Interface IXPressReports
        Sub ShutdownXPressReports()
    End Interface

    Public Class ReportInformation
    End Class

    Public Class XPressReports
        Implements IXPressReports

        Public Sub New(sMachineName As String, iPort As Integer, res As LoginResult, sAppName As String, bValidateCert As Boolean,
                       sCertID As String, oCallback As Object, client As XPEApplicationServiceInterface.XPE_API_CLIENT)
        End Sub

        Public Sub ShutdownXPressReports() Implements IXPressReports.ShutdownXPressReports
        End Sub
    End Class
End Namespace

Namespace XPressReportsBackend
    Public Module modReportsFunctions
        ''' <summary>Renders the badge layout for the user's badge and prints it on the default printer.</summary>
        Public Function PrepareAndPrintBadge(iBadgeLayoutId As Integer, iBadgeID As Integer, iUserID As Integer, ByRef sErr As String) As Boolean
            Return PrintBadge(iBadgeLayoutId, iBadgeID, iUserID, Nothing, sErr)
        End Function
    End Module
End Namespace
