' Stand-in for the Ralvaria.Models library (data models, settings, page and data type names),
' which no registry serves. Field names are the database columns of stubs/schema.sql.
Imports System.Reflection

Namespace Ralvaria.Models

    Public Class BaseData
        Public id As Integer = -1
        Public deleted_at As Date?
        Public lstDependencies As List(Of BaseDataDependency)

        Public Overrides Function ToString() As String
            Dim f As FieldInfo = Me.GetType().GetField("name")
            If f IsNot Nothing Then Return CStr(f.GetValue(Me))
            Return MyBase.ToString()
        End Function

        Public Shared Function GetTypeFromApplicationDataType(adt As modXPEModelDataTypes.ApplicationDataTypes) As Type
            Return modXPEModelDataTypes.DataTypeClasses(adt)
        End Function
    End Class

    Public Class BaseDataDependency
        Public data As BaseData
    End Class

    Public Class UserData : Inherits BaseData
        Public first_name As String = ""
        Public last_name As String = ""
        Public mi As String = ""
        Public user_profile_id As Integer = -1
        Public company_id As Integer = -1
        Public employee_no As String = ""
        Public telephone As String = ""
        Public telephone_cell As String = ""
        Public address_line_1 As String = ""
        Public address_line_2 As String = ""
        Public address_city As String = ""
        Public state As String = ""
        Public address_zip As String = ""
        Public picture_id As Integer = -1
        Public current_zone_id As Integer = -1
        Public last_seen_timestamp As Date?
        Public current_zone_timestamp As Date?
    End Class

    Public Class UserProfileData : Inherits BaseData
        Public name As String = ""
        Public is_default As Boolean
        Public badge_layout_id As Integer = -1
        Public can_login_handheld As Boolean
    End Class

    Public Class CompanyData : Inherits BaseData
        Public name As String = ""
    End Class

    Public Class BadgeTypeData : Inherits BaseData
        Public name As String = ""
        Public uses_default_facility_code As Boolean
        Public default_facility_code As Integer
    End Class

    Public Class GroupData : Inherits BaseData
        Public name As String = ""
    End Class

    Public Class ZoneData : Inherits BaseData
        Public name As String = ""
    End Class

    Public Class BadgeData : Inherits BaseData
        Public badge_no As String = ""
        Public activation_date As Date?
        Public expiration_date As Date?
        Public invalid As String = ""
        Public facility_code As Integer
        Public badge_type_id As Integer = -1
        Public badge_field_data_1 As String = ""
        Public badge_field_data_2 As String = ""
        Public badge_field_data_3 As String = ""
        Public user_id As Integer = -1
        Public external_id As String = ""
    End Class

    ''' <summary>A badge id with several badge numbers and badge types.</summary>
    Public Class ComplexBadgeData : Inherits BaseData
        Public user_id As Integer = -1
    End Class

    Public Class PictureData : Inherits BaseData
        Public picture As Byte()
        Public picture_size As Integer
        Public thumbnail As Byte()
        Public tiny As Byte()
    End Class

    Public Class UDFData : Inherits BaseData
        Public Enum UDFTypes
            BOOL = 0
            TEXT = 1
            TIMESTAMP = 2
        End Enum
        Public name As String = ""
        Public udf_type As UDFTypes
        Public show_status As Boolean
        Public user_profile_ids As String = ""
        Public display_index As Integer
    End Class

    Public Class UsersUDFsData : Inherits BaseData
        Public udf_id As Integer
        Public user_id As Integer
        Public value As String = ""
        Public status As String = ""
    End Class

    Public Class GroupUserData : Inherits BaseData
        Public group_id As Integer
        Public user_id As Integer
    End Class

    Public Class UserZoneData : Inherits BaseData
        Public zone_id As Integer
        Public user_id As Integer
    End Class

    Public Class LoginData : Inherits BaseData
        Public name As String = ""
        Public must_change_password As Boolean
        ''' <summary>Not columns: set to have the service store a new password.</summary>
        Public update_password As Boolean
        Public new_password As String
    End Class

    Public Class ReaderData : Inherits BaseData
        Public name As String = ""
        Public reader_type As String = ""
        ''' <summary>Whether the reader's stream is connected; door_id the door it serves.</summary>
        Public connected As Boolean
        Public door_id As Integer = -1
        Public status As String = ""
        Public location As String = ""
    End Class

    Public Class DoorData : Inherits BaseData
        Public name As String = ""
        Public status As String = ""
    End Class

    Public Class ReaderStatusData : Inherits BaseData
        Public reader_id As Integer
        Public status As String = ""
    End Class

    Public Class ReaderLocationData : Inherits BaseData
        Public reader_id As Integer
        Public location As String = ""
    End Class

    Public Class ActivityData : Inherits BaseData
        Public timestamp As Date?
        Public user_id As Integer = -1
        ''' <summary>The zone the activity puts its user in (0: outside every zone); -1: none.</summary>
        Public zone_id As Integer = -1
        Public reader_name As String = ""
        Public event_id As Integer = -1
        Public description As String = ""
        ''' <summary>Not a column: the user's "last, first", as the service reads it with the row.</summary>
        Public user_name As String = ""
    End Class

    Public Class EventData : Inherits BaseData
        Public name As String = ""
        Public timestamp As Date?
    End Class

    ''' <summary>An answer to a question a handheld reader asked a user.</summary>
    Public Class QuestionnaireAnswerData : Inherits BaseData
        Public timestamp As Date?
        Public user_id As Integer = -1
        Public reader_name As String = ""
        Public question As String = ""
        Public answer As String = ""
        Public user_name As String = ""
    End Class

    Public Class UserLastZoneData : Inherits BaseData
        Public user_id As Integer
        Public zone_id As Integer
        Public timestamp As Date?
    End Class

    Public Class AlarmActivityData : Inherits BaseData
        Public timestamp As Date?
        Public alarm_source_type As Integer
        Public description As String = ""
        Public acknowledged As Boolean
    End Class

    Public Class AlarmNotificationData : Inherits BaseData
        Public alarm_source_type As Integer
    End Class

    ''' <summary>The one settings row; its columns are the settings' names.</summary>
    Public Class SettingsData : Inherits cSettingsVariables
        Public id As Integer = -1

        Public Function GetSettingsVariables() As cSettingsVariables
            Return CType(MemberwiseClone(), cSettingsVariables)
        End Function
    End Class

    Public Class cSettingsVariables
        Public NCFirstName As String = ""
        Public NCLastName As String = ""
        Public AutoGenerateDecimal As Boolean
        Public AutoIncrementBadge As Boolean
        Public AutoGenerateHex As Boolean
        Public IDefaultBadgeType As Integer
        Public BUseExpirationDTP As Boolean
        Public BShowDeletedRecords As Boolean
        Public BShowBadgeExternalIdInGrid As Boolean
        Public BShowFacilityCodeInGrid As Boolean
        Public BShowBDF1 As Boolean
        Public BShowBDF2 As Boolean
        Public BShowBDF3 As Boolean
        Public BDFWithType1 As String = ""
        Public BDFWithType2 As String = ""
        Public BDFWithType3 As String = ""
        Public AutoPrintOnEnroll As Boolean
        Public BEnforceStrictPassword As Boolean
        Public TileImageSize As Integer

        ''' <summary>The settings as the service sends them: a JSON hash of each setting's name and value.</summary>
        Public SerializedHash As String
        ''' <summary>The hash before the save that SerializedHash comes from, if the service sent it.</summary>
        Public PreviousHash As String
        ''' <summary>The badge data fields' UDFs (BDFWithType1..3), as LoadUDFs reads them.</summary>
        Public BDFUDFs As List(Of UDFWithType)

        ''' <summary>Sets the settings from SerializedHash, which sHash gets; False when there is none.</summary>
        Public Function DeserializeHash(ByRef sHash As String) As Boolean
            sHash = SerializedHash
            If String.IsNullOrEmpty(sHash) Then Return False
            Newtonsoft.Json.JsonConvert.PopulateObject(sHash, Me)
            Return True
        End Function

        Public Sub LoadUDFs()
            BDFUDFs = {BDFWithType1, BDFWithType2, BDFWithType3}.Select(Function(s) New UDFWithType(s)).ToList()
        End Sub

        ''' <summary>The settings whose values in SerializedHash differ from PreviousHash, with their new values.</summary>
        Public Function GetChangedSettings() As Dictionary(Of String, Object)
            Dim jNew = Newtonsoft.Json.Linq.JObject.Parse(SerializedHash)
            Dim jOld = Newtonsoft.Json.Linq.JObject.Parse(If(PreviousHash, "{}"))
            Return jNew.Properties().Where(Function(p) Not Newtonsoft.Json.Linq.JToken.DeepEquals(p.Value, jOld(p.Name))).
                ToDictionary(Function(p) p.Name, Function(p) CType(p.Value, Newtonsoft.Json.Linq.JValue).Value)
        End Function
    End Class

    ''' <summary>A badge data field's setting: "name" or "name,type".</summary>
    Public Class UDFWithType
        Public sName As String = ""
        Public Sub New(sUDFWithType As String)
            sName = Split(If(sUDFWithType, ""), ",")(0).Trim()
        End Sub
    End Class

    Public Module modXPEModelDataTypes
        Public Enum ApplicationDataTypes
            USER = 1 : USERS = USER
            USERPROFILE = 2 : USER_PROFILES = USERPROFILE
            COMPANY = 3
            BADGE_TYPE = 4 : BADGETYPE = BADGE_TYPE
            ACCESS_LEVEL = 5 : GROUP = ACCESS_LEVEL
            SUBSET_READER_AND_DOOR = 6
            BADGE = 7 : BADGES = BADGE : SINGLE_BADGE = BADGE
            COMPLEX_BADGE = 8
            PICTURE = 9
            UDFDATA = 10
            USERS_UDF = 11 : USER_UDFS = USERS_UDF
            LOGINDATA = 12
            GROUP_USER = 13
            USER_ZONE = 14
        End Enum

        Friend ReadOnly DataTypeClasses As New Dictionary(Of ApplicationDataTypes, Type) From {
            {ApplicationDataTypes.USER, GetType(UserData)}, {ApplicationDataTypes.USERPROFILE, GetType(UserProfileData)},
            {ApplicationDataTypes.COMPANY, GetType(CompanyData)}, {ApplicationDataTypes.BADGE_TYPE, GetType(BadgeTypeData)},
            {ApplicationDataTypes.ACCESS_LEVEL, GetType(GroupData)}, {ApplicationDataTypes.SUBSET_READER_AND_DOOR, GetType(ZoneData)},
            {ApplicationDataTypes.BADGE, GetType(BadgeData)}, {ApplicationDataTypes.COMPLEX_BADGE, GetType(ComplexBadgeData)},
            {ApplicationDataTypes.PICTURE, GetType(PictureData)}, {ApplicationDataTypes.UDFDATA, GetType(UDFData)},
            {ApplicationDataTypes.USERS_UDF, GetType(UsersUDFsData)}, {ApplicationDataTypes.LOGINDATA, GetType(LoginData)},
            {ApplicationDataTypes.GROUP_USER, GetType(GroupUserData)}, {ApplicationDataTypes.USER_ZONE, GetType(UserZoneData)}}

        ''' <summary>One value a page; the other names are the same page as the files call it.</summary>
        Public Enum GUARD_PAGES
            ACTIVITY = 0 : ViewActivity = ACTIVITY
            ALARMS = 1 : ViewAlarms = ALARMS
            EVENTS = 2 : ViewEvents = EVENTS
            GUARD = 3 : Guests = GUARD
            MUSTER = 4 : ViewMuster = MUSTER
            OCCUPANCY = 5 : ViewOccupancy = OCCUPANCY
            READER_STATUS = 6 : ViewReaders = READER_STATUS
            EDU_ENROLL = 7 : EDUCATION_USERS = EDU_ENROLL : Guardians = EDU_ENROLL
            HOSTED_ENROLL = 8 : ENROLL_NEW = HOSTED_ENROLL : HostUsers = HOSTED_ENROLL
            BLUVISION_ENROLL = 9
            QUESTIONNAIRE = 10
            ADDEDITINFO = 11 : AddEditUserLocation = ADDEDITINFO
            ISSUE_BADGES = 12
            SERVICE_SETUP = 13
            MDI_HOST = 14
            ENROLL_VISITOR = 15
            ListOccupancyChanges = 16
        End Enum
    End Module

    Public Module modGuardSharedEnums
        ''' <summary>sEnabledPages is a comma-separated list of page numbers; "" enables all.</summary>
        Public Function GetEnabledListFromSettings(ByRef bAllEnabled As Boolean, sEnabledPages As String) As List(Of modXPEModelDataTypes.GUARD_PAGES)
            Dim lst As New List(Of modXPEModelDataTypes.GUARD_PAGES)
            For Each s In If(sEnabledPages, "").Split(","c)
                If IsNumeric(s) Then lst.Add(CType(CInt(s), modXPEModelDataTypes.GUARD_PAGES))
            Next
            bAllEnabled = (lst.Count = 0)
            Return lst
        End Function
    End Module

End Namespace
