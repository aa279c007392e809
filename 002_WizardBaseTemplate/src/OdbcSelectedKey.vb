' Carries a chosen data source's name and type along with its server, database, credentials,
' trusted-connection flag and driver. The constructors set only the name and type and leave the
' other properties at their defaults.
Imports WizardBaseTemplate.Enumerations
Imports Microsoft.Win32

Public Class OdbcSelectedKey
    Public Sub New()
        DsnName = ""
        [type] = DataSourceType.System
    End Sub

    Public Sub New(ByVal nome As String, ByVal tipo As DataSourceType)
        DsnName = nome
        [type] = tipo
    End Sub

    Public Property DsnName() As String

    Public Property [type]() As DataSourceType

    Public Property server() As String

    Public Property database() As String

    Public Property user() As String

    Public Property password() As String

    Public Property trusted_connection() As Boolean

    Public Property driver() As String

End Class
