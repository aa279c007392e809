' Gathers a project's settings in one structure: the project file and paths, ODBC and SQL
' connection details, and deploy options. Assigning the structure copies its fields, but
' ProjectFileInfoObj still refers to the same FileInfo object.
Imports System.Data.Odbc
Imports System.IO

Public Structure PrjSettings
    Public DefaultOdbcPlugin As String
    Public ProjectFileInfoObj As FileInfo
    Public ProjectDataPath As String
    Public ProjectRealtimedb_fullname As String
    Public ProjectName As String
    Public validProjectFullName As String
    Public selectedDSN As String
    Public connectionString As String
    Public connectionStringSQL As String
    Public sqlVersion As String
    Public dbServerInstance As String
    Public dbName As String
    Public dbUser As String
    Public odbcSelectedValues As OdbcSelectedKey
    Public tipoSinottico As Integer
    Public deployCommand As String
    Public deployExe As String
    Public deployExeArguments As String
    ''' <summary>
    ''' Unassigned, this is False and the string fields are Nothing.
    ''' </summary>
    Public deployReport As Boolean
End Structure
