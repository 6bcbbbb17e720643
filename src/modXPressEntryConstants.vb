''' <summary>
''' Gathers shared values: labels for the application's function areas, highlight colours, numbered
''' mode enums, and checks that compare a device's version string against a minimum.
''' TryParseDeviceVersion cuts any "+" and "-" suffixes before calling Version.TryParse.
''' IsDeviceVersionSupported builds on it and compares the result with MIN_SUPPORTED_DEVICE_VERSION.
''' DEFAULT_WIEGAND reads the text of a file stored beside the executable.
''' </summary>
Public Module modXPressEntryConstants
    Public Const APP_FUNCTIONS_ENTRY_EXIT As String = "Entry / Exit"
    Public Const APP_FUNCTIONS_MUSTER As String = "Muster"
    Public Const APP_FUNCTIONS_EVENTS As String = "Events"
    Public Const APP_FUNCTIONS_QUESTIONNAIRE = "Questionnaire"
    Public Const APP_FUNCTIONS_ALARMS = "Alarms"
    Public Const APP_FUNCTIONS_MESSAGES = "Messages"

    ' Mark these results in yellow -- Color = RGB(255,255,153)
    Public OCCUPANT_HIGHLIGHT_1 As Integer = System.Drawing.Color.FromArgb(255, 255, 153).ToArgb ' Yellow
    ' Mark these results in orange -- Color = RGB(255,215,118)
    Public OCCUPANT_HIGHLIGHT_2 As Integer = System.Drawing.Color.FromArgb(255, 215, 118).ToArgb
    ' Mark these results in red -- Color = RGB(255,99,99)
    Public OCCUPANT_HIGHLIGHT_3 As Integer = System.Drawing.Color.FromArgb(255, 99, 99).ToArgb '= &H6363FF Red


    Public Enum PolyTable As Integer
        DOOR = 1
        READER = 2
        ZONE = 3
    End Enum

    ''' <summary>
    ''' EntryMode and StartupMode share several member names but not their numbers, such as
    ''' MODE_SETTINGS being 5 here and 3 below, so converting between them must go by name, not by
    ''' value.
    ''' </summary>
    Public Enum EntryMode As Integer
        MODE_NOTSET = -1
        MODE_EXIT = 0
        MODE_ENTRY = 1
        MODE_LOGIN = 2
        MODE_MUSTER = 3
        MODE_MUSTER_ONLY = 4
        MODE_SETTINGS = 5
        MODE_ENROLLMENT = 6
        MODE_CERTIFICATES = 7
        MODE_VERIFICATION = 8
        MODE_FREEDOM_ENTRY = 9
        MODE_FREEDOM_EXIT = 10
        MODE_AUTO_ENTRY_EXIT = 12
        MODE_DOOR_CHANGE = 13
        MODE_ZONE_CHANGE = 14
    End Enum
    Public Enum StartupMode As Integer
        MODE_EXIT = 0
        MODE_ENTRY = 1
        MODE_AUTO_ENTRY_EXIT = 2
        MODE_SETTINGS = 3
        MODE_ENROLLMENT = 4
        MODE_MUSTER = 6
        MODE_VERIFICATION = 7
        MODE_EVENTS = 8
        MODE_FREEDOM_ENTRY = 9
        MODE_FREEDOM_EXIT = 10
        MODE_MULTI_USER = 12
        MODE_ENTRY_EXIT_ITEM = 13
        MODE_LIVE_VALIDATION = 14
    End Enum

    Public Function DEFAULT_WIEGAND() As String
        ' The path is concatenated directly, so the executable path must end with a separator; the
        ' error text is discarded, and callers get whatever GetFileContents returns.
        Dim strPath As String = Ralvaria.Utilities.modGeneral.GetApplicationExecutablePath() & "WF.INI"
        Dim strError As String = ""
        Return Ralvaria.Utilities.modFileFunctions.GetFileContents(strPath, strError)
    End Function

    Public ReadOnly MIN_SUPPORTED_DEVICE_VERSION As New Version(3, 7, 28)

    Public ReadOnly Property MinSupportedDeviceVersionString As String
        Get
            Return MIN_SUPPORTED_DEVICE_VERSION.ToString()
        End Get
    End Property

    Public Function TryParseDeviceVersion(rawVersion As String, ByRef parsed As Version) As Boolean
        parsed = Nothing

        ' A Nothing input becomes an empty string, so it returns False instead of throwing.
        Dim sanitized = If(rawVersion, String.Empty).Trim()
        If String.IsNullOrEmpty(sanitized) Then Return False

        ' The "+" suffix is cut first, so "3.7.28-beta+build-5" becomes "3.7.28-beta" and then
        ' "3.7.28".
        Dim plusIndex = sanitized.IndexOf("+"c)
        If plusIndex >= 0 Then sanitized = sanitized.Substring(0, plusIndex)
        Dim dashIndex = sanitized.IndexOf("-"c)
        If dashIndex >= 0 Then sanitized = sanitized.Substring(0, dashIndex)

        sanitized = sanitized.Trim()
        If String.IsNullOrEmpty(sanitized) Then Return False
        ' Version.TryParse needs two to four numeric parts, so "3" fails, and on failure parsed is
        ' left as Nothing.
        Return Version.TryParse(sanitized, parsed)
    End Function

    Public Function IsDeviceVersionSupported(rawVersion As String) As Boolean
        Dim parsed As Version = Nothing
        Return TryParseDeviceVersion(rawVersion, parsed) AndAlso parsed IsNot Nothing AndAlso parsed >= MIN_SUPPORTED_DEVICE_VERSION
    End Function

End Module
