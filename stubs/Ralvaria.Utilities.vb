' Stand-in for the Ralvaria.Utilities library (paths, files, exceptions, device id, logging),
' which no registry serves.
Imports System.IO

Namespace Ralvaria.Utilities

    Public Module modGeneral
        Public Function GetApplicationExecutablePath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function

        ''' <summary>The program's data folder, ending with a separator; XPE_APPDATA overrides it.</summary>
        Public Function GetAndCreateAppDataPath(bCreate As Boolean) As String
            Dim sPath = Environment.GetEnvironmentVariable("XPE_APPDATA")
            If String.IsNullOrEmpty(sPath) Then
                sPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ralvaria", "XPressEntryClient")
            End If
            If bCreate Then Directory.CreateDirectory(sPath)
            Return sPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function

        Public Function GetExceptionText(ex As Exception, iDepth As Integer) As String
            Dim s As String = ""
            While ex IsNot Nothing AndAlso iDepth > 0
                s &= If(s = "", "", " -> ") & ex.Message
                ex = ex.InnerException
                iDepth -= 1
            End While
            Return s
        End Function

        Public Function NullToDate(o As Object) As Date
            If o Is Nothing OrElse IsDBNull(o) OrElse Not IsDate(o) Then Return Date.MinValue
            Return CDate(o)
        End Function
    End Module

    Public Module modFileFunctions
        Public Function GetFileContents(sPath As String, ByRef sErr As String) As String
            Try
                Return File.ReadAllText(sPath)
            Catch ex As Exception
                sErr = ex.Message
                Return ""
            End Try
        End Function
    End Module

    Public Module DeviceManagement
        ''' <summary>This machine's id (/etc/machine-id where there is one).</summary>
        Public Function GetDeviceId() As String
            If File.Exists("/etc/machine-id") Then Return File.ReadAllText("/etc/machine-id").Trim()
            Return Environment.MachineName
        End Function
    End Module

End Namespace

Namespace Ralvaria.Utilities.Logging

    Public Enum LOG_TYPE
        INFO = 0
        WARNING = 1
        [ERROR] = 2 : ERR = [ERROR] : ERR_LOG = [ERROR]
    End Enum

    Public Enum LOG_SOURCE
        CLIENT = 0
        API = 1
    End Enum

    Public Class LogEntry
        Public message As String
        Public log_type As LOG_TYPE
    End Class

    Public Module DatabaseLogger
        ''' <summary>Writes the entry to the service database's logs table.</summary>
        Public Sub AddToDatabaseLog(sMsg As String, logType As LOG_TYPE, Optional logSource As LOG_SOURCE = LOG_SOURCE.CLIENT)
            Try
                XPressEntryAPIServiceInterface.XPEDatabase.Exec("INSERT INTO logs (message, log_type, log_source, created_at) VALUES (@p0, @p1, @p2, @p3)",
                                                               sMsg, CInt(logType), CInt(logSource), Date.UtcNow)
            Catch ex As Exception
                Console.Error.WriteLine(logType.ToString & ": " & sMsg)
            End Try
        End Sub
    End Module

End Namespace
