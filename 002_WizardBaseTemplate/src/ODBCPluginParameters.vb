''' <summary>
''' Holds driver, server, database and trusted-connection settings as plain properties with no
''' behaviour.
''' </summary>
Public Class ODBCPluginParameters
    Public Property driver() As String
    Public Property server() As String
    Public Property database() As String
    Public Property trusted_connection() As Boolean
End Class
