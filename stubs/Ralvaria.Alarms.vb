' Stand-in for the Ralvaria.Alarms library, which no registry serves.
Namespace Ralvaria.Alarms
    Public Module modAlarms
        Public Enum ALARM_SOURCE_TYPE
            NONE = 0
            DOOR = 1
            READER = 2
            ZONE = 3
            SYSTEM = 4
        End Enum

        Public Function GetAlarmSourceName(t As ALARM_SOURCE_TYPE) As String
            Return StrConv(t.ToString(), VbStrConv.ProperCase)
        End Function
    End Module
End Namespace
