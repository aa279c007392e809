Imports System.Data.SqlClient
Imports WizardBaseTemplate

''' <summary>
''' The OEE database the DB-backed tests share: restored once per run through the wizard's own
''' page 2 (RestoreDB, CreateDSN) on the SQL Server stand-in, and dropped at the end.
''' </summary>
<SetUpFixture>
Public Class OeeDatabase

    Public Const Name As String = "UnitTests_OEE"
    Public Const Master As String = "Server=localhost;Database=master;User Id=oee;Password=oee;"
    Public Const OdbcConnection As String = "Dsn=" & Name & ";uid=oee;pwd=oee"

    <OneTimeSetUp>
    Public Sub Restore()
        Drop(Name)
        AppHost.StartAs(GetType(StartClass).Assembly)
        Dim page As New ucStep2(Nothing, Nothing)
        If Not page.RestoreDB(Master, Name) Then Throw New Exception("restore failed")
        Dim settings As New ODBCPluginParameters With {.server = "localhost", .database = Name, .driver = "SQL Server"}
        If Not page.CreateDSN(settings, Name, Enumerations.DataSourceType.User) Then Throw New Exception("DSN not created")
        StartClass.projectSettings.connectionString = OdbcConnection
        commonFunc.Language_ID = 1
    End Sub

    <OneTimeTearDown>
    Public Sub Remove()
        If commonFunc.odbcConn IsNot Nothing Then commonFunc.odbcConn.Close()
        Drop(Name)
    End Sub

    ''' <summary>Runs one statement with ? parameters on the test database; returns its first value.</summary>
    Public Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using cn As New System.Data.Odbc.OdbcConnection(OdbcConnection), cmd As New System.Data.Odbc.OdbcCommand(text, cn)
            For Each v In values
                cmd.Parameters.AddWithValue("?", v)
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Drops the database when it exists.</summary>
    Public Shared Sub Drop(ByVal database As String)
        Using cn As New SqlConnection(Master), cmd As New SqlCommand("DROP DATABASE " & database, cn)
            cn.Open()
            Try
                cmd.ExecuteNonQuery()
            Catch ex As SqlException When ex.Message.Contains("does not exist")
            End Try
        End Using
    End Sub

End Class
