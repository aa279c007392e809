' Lists ODBC data source names from the registry, keeping only those whose driver text contains
' "SQL Server". The constructor and Refresh both fill three SortedLists, each keyed by DSN name
' with a DataSourceType value. One holds machine-wide sources from HKEY_LOCAL_MACHINE, one holds
' per-user sources from HKEY_CURRENT_USER, and one is a merged list built by
' GetAllDataSourceNames. The merged list reads the user hive first, so a name defined in both
' hives keeps the User tag.
Imports Microsoft.Win32
Imports System.OperatingSystem

Public Class OdbcDsnList

#Region "Public Property"
    ''' <summary>
    ''' Assigned only in the constructor, after all three lists are built, so any constructed
    ''' instance reports True.
    ''' </summary>
    Private _initialized As Boolean
    ''' <summary>
    ''' Keys are DSN names and values are DataSourceType.User; SortedList keeps the keys ordered, so
    ''' callers enumerate them sorted.
    ''' </summary>
    Private _UserDsnList As SortedList
    Private _SystemDsnList As SortedList
    Private _DsnList As SortedList
    Private _ConnectionString As String

    Public ReadOnly Property initialized() As Boolean
        Get
            Return _initialized
        End Get
    End Property

    Public ReadOnly Property UserDsnList() As SortedList
        Get
            Return _UserDsnList
        End Get
    End Property

    Public ReadOnly Property SystemDsnList() As SortedList
        Get
            Return _SystemDsnList
        End Get
    End Property

    Public ReadOnly Property DsnList() As SortedList
        Get
            Return _DsnList
        End Get
    End Property

    Public ReadOnly Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Rebuilds each list as a new SortedList, so a list obtained earlier from a property keeps its
    ''' old contents instead of updating in place.
    ''' </summary>
    Public Sub Refresh()

        _SystemDsnList = GetSystemDataSourceNames()
        _UserDsnList = GetUserDataSourceNames()
        _DsnList = GetAllDataSourceNames()

    End Sub

    ''' <summary>
    ''' Opens Software, ODBC, ODBC.INI and ODBC Data Sources under HKEY_LOCAL_MACHINE one level at a
    ''' time, stopping at the first missing key and then returning an empty list. Under the last key
    ''' each value name is a DSN and its data is the driver name.
    ''' </summary>
    Private Function GetSystemDataSourceNames() As SortedList
        Dim dsnNames As New SortedList
        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software")
        Dim sName As String
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC")
            If Not regKey Is Nothing Then
                regKey = regKey.OpenSubKey("ODBC.INI")
                If Not regKey Is Nothing Then
                    regKey = regKey.OpenSubKey("ODBC Data Sources")
                    If Not regKey Is Nothing Then
                        For Each sName In regKey.GetValueNames
                            ' String.Contains is ordinal and case-sensitive: data "SQL Server" or
                            ' "xyz for SQL Server" matches, while "sql server" does not.
                            If regKey.GetValue(sName).ToString().Contains("SQL Server") Then
                                ' SortedList.Add throws on an existing key, so this check keeps a
                                ' repeated name from aborting the loop.
                                If Not dsnNames.ContainsKey(sName) Then
                                    dsnNames.Add(sName, DataSourceType.System)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' If any subkey on the path is missing, regKey is Nothing here and Close throws. The empty
        ' Catch swallows that, so the result is an empty list.
        Try
            regKey.Close()
        Catch
        End Try
        Return dsnNames
    End Function

    ''' <summary>
    ''' Same walk as GetSystemDataSourceNames but under HKEY_CURRENT_USER, tagging each match as
    ''' DataSourceType.User.
    ''' </summary>
    Private Function GetUserDataSourceNames() As SortedList

        Dim dsnNames As New SortedList
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
        Dim sName As String
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC")
            If Not regKey Is Nothing Then
                regKey = regKey.OpenSubKey("ODBC.INI")
                If Not regKey Is Nothing Then
                    regKey = regKey.OpenSubKey("ODBC Data Sources") ' Please note, there is a space between ODBC and data sources
                    If Not regKey Is Nothing Then
                        For Each sName In regKey.GetValueNames
                            If regKey.GetValue(sName).ToString().Contains("SQL Server") Then
                                If Not dsnNames.ContainsKey(sName) Then
                                    dsnNames.Add(sName, DataSourceType.User)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

        Try
            regKey.Close()
        Catch
        End Try
        Return dsnNames
    End Function

    ''' <summary>
    ''' Utilizza l'hive HKEY_CURRENT_USER e quello di HKEY_LOCAL_MACHINE per fare l'elenco delle DSN trovate 
    ''' </summary>
    Private Function GetAllDataSourceNames() As SortedList

        ' Both passes add into this one list and skip names already present, so order decides the
        ' tag: if "Prod" is a SQL Server DSN in both hives, the user pass adds Prod=User first and
        ' the machine pass skips it.
        Dim dsnNames As New SortedList
        Dim regKey As RegistryKey
        Dim sName_user, sName_Local As String

        ''FIRST LOOP ON HKEY_CURRENT_USER
        regKey = Registry.CurrentUser.OpenSubKey("Software")
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC")
            If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC.INI")
                If Not regKey Is Nothing Then
                    regKey = regKey.OpenSubKey("ODBC Data Sources") ' Please note, there is a space between ODBC and data sources
                    If Not regKey Is Nothing Then
                        For Each sName_user In regKey.GetValueNames
                            If regKey.GetValue(sName_user).ToString().Contains("SQL Server") Then
                                If Not dsnNames.ContainsKey(sName_user) Then
                                    dsnNames.Add(sName_user, DataSourceType.User)
                                End If
                            End If
                        Next
                    End If
                    ' Close sits inside the ODBC.INI branch: if ODBC Data Sources is missing,
                    ' regKey is Nothing and the empty Catch absorbs the failure; if an earlier key
                    ' is missing, no Close is attempted.
                    Try
                        regKey.Close()
                    Catch
                    End Try
                End If
            End If
        End If

        ''SECOND LOOP ON HKEY_LOCAL_MACHINE
        regKey = Registry.LocalMachine.OpenSubKey("Software")
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC")
            If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("ODBC.INI")
                If Not regKey Is Nothing Then
                    regKey = regKey.OpenSubKey("ODBC Data Sources")
                    If Not regKey Is Nothing Then
                        For Each sName_Local In regKey.GetValueNames
                            If regKey.GetValue(sName_Local).ToString().Contains("SQL Server") Then
                                If Not dsnNames.ContainsKey(sName_Local) Then
                                    dsnNames.Add(sName_Local, DataSourceType.System)
                                End If
                            End If
                        Next
                    End If
                    Try
                        regKey.Close()
                    Catch
                    End Try
                End If
            End If
        End If

        Return dsnNames
    End Function

    ''' <summary>
    ''' Reads the registry once per list, exactly as Refresh does, so the per-hive lists and the
    ''' merged list are built independently of each other.
    ''' </summary>
    Public Sub New()
        _SystemDsnList = GetSystemDataSourceNames()
        _UserDsnList = GetUserDataSourceNames()
        _DsnList = GetAllDataSourceNames()

        _initialized = True
    End Sub

End Class
