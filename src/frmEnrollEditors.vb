''' <summary>
''' The visitor, education and Bluvision editors that frmHostUsers hosts: each does frmEnroll's work.
''' </summary>
Public Class frmVisitor : Inherits frmEnroll
    Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))
        MyBase.New(settings, udfs)
    End Sub
End Class

Public Class frmEducationEnroll : Inherits frmEnroll
    Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))
        MyBase.New(settings, udfs)
    End Sub
End Class

Public Class frmBluvisionEnroll : Inherits frmEnroll
    Public Sub New(settings As cSettingsVariables, udfs As List(Of UDFData))
        MyBase.New(settings, udfs)
    End Sub
End Class
