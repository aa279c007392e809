Imports WizardBaseTemplate.Enumerations
Imports Microsoft.Win32

''' <summary>
''' Snapshot of one ODBC data source, read from the registry when it is built with a name. The
''' parameterless constructor reads nothing and leaves Exist False.
''' </summary>
Public Class OdbcKey
    Public Property DsnName() As String
    Public Property DsnType() As DataSourceType
    Public Property Exist() As Boolean
    'Parametri Visibili attraverso la System.RegistryKey
    Public Property dbServerInstance() As String
    Public Property dbDatabaseName() As String
    Public Property trusted_connection() As Boolean
    Public Property dbUser() As String
    'Parametri Visibili attraverso la CurrentUser.RegistryKey
    Public Property dbDriver() As String
    '------------------------------------------------------------------------------
    Public Sub New()
        DsnName = ""
        DsnType = DataSourceType.System
    End Sub

    Public Sub New(ByVal nome As String, ByVal tipo As DataSourceType)
        DsnName = nome
        DsnType = tipo
        ' Exist takes the result of GetParameters, which is False for an empty name, a name with
        ' no key under ODBC.INI or when reading the registry throws.
        Exist = GetParameters()
    End Sub

    Public Sub Update()

    End Sub

    Private Function GetParameters() As Boolean
        Dim dsnKey As RegistryKey
        Dim dataSourcesKey As RegistryKey
        If DsnName <> "" Then
            ' User data sources are read under HKEY_CURRENT_USER and any other type under
            ' HKEY_LOCAL_MACHINE. Both keys are opened read-only.
            If DsnType = DataSourceType.User Then
                'apri la cartella sotto user
                dsnKey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\" & DsnName, False)
                ' apri la cartella secondaria
                dataSourcesKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\ODBC\ODBC.INI\ODBC Data Sources", False)
                dataSourcesKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\ODBC\ODBC.INI\ODBC Data Sources", False)
            Else
                'apri la cartella sotto system
                dsnKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\" & DsnName, False)
                ' apri la cartella secondaria
                dataSourcesKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\ODBC\ODBC.INI\ODBC Data Sources", False)
            End If

            ' These are reset before reading, so a value absent from the registry leaves an empty
            ' string or False.
            dbServerInstance = ""
            dbDatabaseName = ""
            trusted_connection = False
            dbUser = ""
            dbDriver = ""
            Try
                ' se la cartella primaria esiste allora
                If Not dsnKey Is Nothing Then
                    'recupera tutte le configurazioni
                    For Each valueName As String In dsnKey.GetValueNames()
                        Select Case valueName
                            Case "Trusted_Connection" ' trusted connection
                                ' Only the text YES, in any letter case, sets trusted_connection;
                                ' any other value leaves it False.
                                If dsnKey.GetValue(valueName).ToString.ToUpper = "YES" Then
                                    trusted_connection = True
                                End If
                            Case "LastUser" ' database User
                                dbUser = dsnKey.GetValue(valueName).ToString
                            Case "Database" 'database name
                                dbDatabaseName = dsnKey.GetValue(valueName).ToString
                            Case "Server" ' Machine Name and Instance
                                dbServerInstance = dsnKey.GetValue(valueName).ToString
                        End Select
                    Next
                Else
                    Return False
                End If
                ' se la cartella secondaria esiste, allora 
                If Not dataSourcesKey Is Nothing Then
                    ' The driver is the data of the value whose name equals DsnName in the ODBC
                    ' Data Sources list. If no name matches, dbDriver stays empty.
                    For Each valueName As String In dataSourcesKey.GetValueNames()
                        If valueName = DsnName Then
                            dbDriver = dataSourcesKey.GetValue(valueName).ToString
                        End If
                    Next
                End If
                Return True
            Catch ex As Exception
                ' A registry read error is shown in a message box and reported as False.
                MsgBox("exception: " & ex.Message)
                Return False
            Finally
                If Not dsnKey Is Nothing Then dsnKey.Close()
                If Not dataSourcesKey Is Nothing Then dataSourcesKey.Close()
            End Try
        Else
            Return False
        End If
    End Function
End Class
