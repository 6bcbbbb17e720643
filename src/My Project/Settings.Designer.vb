Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SerializedPrinterSettings() As String
            Get
                Return CType(Me("SerializedPrinterSettings"), String)
            End Get
            Set(value As String)
                Me("SerializedPrinterSettings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property LastUserProfileAdded() As Integer
            Get
                Return CType(Me("LastUserProfileAdded"), Integer)
            End Get
            Set(value As Integer)
                Me("LastUserProfileAdded") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property LastCompanyAdded() As Integer
            Get
                Return CType(Me("LastCompanyAdded"), Integer)
            End Get
            Set(value As Integer)
                Me("LastCompanyAdded") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property LastAccessGroupAdded() As Integer
            Get
                Return CType(Me("LastAccessGroupAdded"), Integer)
            End Get
            Set(value As Integer)
                Me("LastAccessGroupAdded") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastSelectedVideo() As String
            Get
                Return CType(Me("LastSelectedVideo"), String)
            End Get
            Set(value As String)
                Me("LastSelectedVideo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property CameraToUse() As String
            Get
                Return CType(Me("CameraToUse"), String)
            End Get
            Set(value As String)
                Me("CameraToUse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property CameraSettingsToUse() As Integer
            Get
                Return CType(Me("CameraSettingsToUse"), Integer)
            End Get
            Set(value As Integer)
                Me("CameraSettingsToUse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FormLocations() As String
            Get
                Return CType(Me("FormLocations"), String)
            End Get
            Set(value As String)
                Me("FormLocations") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.XPressEntryClient.My.MySettings
            Get
                Return Global.XPressEntryClient.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
