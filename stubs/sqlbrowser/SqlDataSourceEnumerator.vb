' Stand-in for the SQL Server Browser enumeration of System.Data.Sql.SqlDataSourceEnumerator,
' which Mono does not implement (GetDataSources throws NotImplementedException). Compiled into
' the wizard on Mono only (WizardBaseTemplate.vbproj), where it takes the place of that class
' for ucStep2's server list. It asks the SQL Server Browser protocol (SSRP, UDP 1434) of this
' machine, which the SQL Server stand-in answers, and lists the instances that reply.
Imports System.Net
Imports System.Net.Sockets

Public NotInheritable Class SqlDataSourceEnumerator

    Public Shared ReadOnly Instance As New SqlDataSourceEnumerator

    Public Function GetDataSources() As DataTable
        Dim table As New DataTable("SqlDataSources")
        For Each column In {"ServerName", "InstanceName", "IsClustered", "Version"}
            table.Columns.Add(column, GetType(String))
        Next

        Using udp As New UdpClient()
            udp.Client.ReceiveTimeout = 1000
            ' CLNT_UCAST_EX: every instance on the host answers with its description.
            udp.Send({3}, 1, New IPEndPoint(IPAddress.Loopback, 1434))
            Try
                Do
                    Dim from As IPEndPoint = Nothing
                    Dim reply As Byte() = udp.Receive(from)
                    ' SVR_RESP: 0x05, a 16-bit length, then "key;value;...;;" per instance.
                    Dim text As String = System.Text.Encoding.ASCII.GetString(reply, 3, reply.Length - 3)
                    For Each description In text.Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim parts As String() = description.Split(";"c)
                        Dim values As New Dictionary(Of String, String)
                        For i As Integer = 0 To parts.Length - 2 Step 2
                            values(parts(i)) = parts(i + 1)
                        Next
                        ' The default instance is listed by server name alone.
                        Dim instanceName As String = values("InstanceName")
                        If instanceName = "MSSQLSERVER" Then instanceName = ""
                        table.Rows.Add(values("ServerName"), instanceName, values("IsClustered"), values("Version"))
                    Next
                Loop
            Catch ex As SocketException
                ' No further answer within the timeout.
            End Try
        End Using
        Return table
    End Function

End Class
