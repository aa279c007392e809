' Runs one wizard step that lets the user pick a SQL Server instance and an authentication mode,
' then prepares the project's database and an ODBC DSN for it. EnterAction pre-fills the form from
' a DSN named after the project, found in the registry; otherwise it starts a background search
' for servers to fill the combo box. ExitAction checks the server version and permissions over
' SqlClient against master. If the database is missing, it offers a restore from a backup file. It
' then creates the DSN through SQLConfigDataSourceW, tests that DSN over ODBC and writes the
' results into StartClass.projectSettings. The fields pluginSettings, memOdbc and memSelectedKey,
' and the navigation delegates given to the constructor, carry state between these handlers.
Imports Microsoft.Win32.Registry
Imports System.IO
Imports System.Xml
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports WizardBaseTemplate.MetodiSqlNativi


Public Class ucStep2
    Implements IWizardUserControl


    Private Const vbAPINull As Integer = 0

    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" Alias "SQLConfigDataSource" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer

    Private Const ODBC_ADD_DSN As Short = 1

    ''' <summary>
    ''' Holds the DSN name, user id and password that ParseOdbcString extracts from a driver-manager
    ''' connection string; btnNewODBC_Click copies them into memSelectedKey.
    ''' </summary>
    Public Structure DsnMembers
        Dim Dsn As String
        Dim Uid As String
        Dim Pwd As String
    End Structure

    ''' <summary>
    ''' Values passed as fRequest. The odd codes act on per-user DSNs and the even ones on
    ''' machine-wide DSNs; CreateDSN uses 3 then 1 for user scope, and 6 then 4 for system scope.
    ''' </summary>
    Private Enum RequestFlags As UShort
        ODBC_ADD_DSN = 1
        ODBC_CONFIG_DSN = 2
        ODBC_REMOVE_DSN = 3
        ODBC_ADD_SYS_DSN = 4
        ODBC_CONFIG_SYS_DSN = 5
        ODBC_REMOVE_SYS_DSN = 6
        ODBC_REMOVE_DEFAULT_DSN = 7
    End Enum

    ''' <summary>
    ''' Unicode entry point, so both strings are marshalled as UTF-16. lpszAttributes is a list of
    ''' key=value pairs, each ended by a NUL; the marshaller's own terminating NUL closes the list.
    ''' SetLastError keeps the Win32 error available after a False result.
    ''' </summary>
    <DllImport("ODBCCP32.dll", EntryPoint:="SQLConfigDataSourceW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function SQLConfigDataSourceW(ByVal hwndParent As IntPtr, ByVal fRequest As RequestFlags, ByVal lpszDriver As String, ByVal lpszAttributes As String) _
    As Boolean
    End Function


    '********************************************************************************************************
    '************ FIND AN ODBC USING REGISTRY FUNCTION (Referred by some of the ODBC function  **************
    '********************************************************************************************************
    Public Function FindOdbc(ByVal odbcName As String) As OdbcKey
        ' Searches the value names under "ODBC Data Sources", first in the current-user hive
        ' (returns a User key) and then in the local-machine hive (returns a System key). A user
        ' DSN therefore wins over a system DSN of the same name. The match is made with the =
        ' operator on the whole name.
        Dim dsnListKey As Microsoft.Win32.RegistryKey
        Dim dict As New Collections.Generic.Dictionary(Of String, String)

        Try
            'reading ODBC Data Key
            dsnListKey = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", False)

            'is there a key
            If Not dsnListKey Is Nothing Then
                For Each valName As String In dsnListKey.GetValueNames
                    If valName = odbcName Then
                        Return New OdbcKey(valName, Enumerations.DataSourceType.User)
                    End If
                Next
            End If

            ' Closes the user-hive key before the variable is reused, because Finally closes only
            ' the key held at that moment.
            If Not dsnListKey Is Nothing Then dsnListKey.Close()
            dsnListKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", False)

            'is there a key
            If Not dsnListKey Is Nothing Then
                For Each valName As String In dsnListKey.GetValueNames
                    If valName = odbcName Then
                        Return New OdbcKey(valName, Enumerations.DataSourceType.System)
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("FindOdbc - exception: ") & ex.Message, MsgBoxStyle.Exclamation, "Wizard OEE")
        Finally
            ' Finally also runs on the early Return inside either loop, so the key open at that
            ' point is released.
            If Not dsnListKey Is Nothing Then dsnListKey.Close()
        End Try


        ' Reached when neither hive lists the name, or after an exception has been reported.
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes any DSN of the same name and scope, then adds it with the new attributes, so an
    ''' existing DSN is replaced rather than left unchanged. Returns True only when the add call
    ''' succeeds; a Nothing settings object returns False before any ODBC call.
    ''' </summary>
    Public Function CreateDSN(ByVal settings As ODBCPluginParameters, ByVal odbcName As String, ByVal tipo As Enumerations.DataSourceType) As Boolean

        If settings Is Nothing Then Return False

        ' The Boolean API result is stored in an Integer, so True becomes -1 and False becomes 0;
        ' the final res <> 0 test reads success that way.
        Dim res As Integer = 0

        Dim dsnBuffer As String

        '----------------------------------------------------------------------
        ' Dati DSN
        '----------------------------------------------------------------------
        Dim sdriver As String = settings.driver

        ' For odbcName "Line1_OEE", server "HOST\SQLEXPRESS" and an empty database, the buffer
        ' becomes DSN=Line1_OEE, Description, Server=HOST\SQLEXPRESS and Database=Line1_OEE, each
        ' followed by NUL. A trusted connection adds Trusted_Connection=Yes before Server.
        dsnBuffer = "DSN=" & odbcName & ControlChars.NullChar
        dsnBuffer &= "Description=Movicon ODBC" & ControlChars.NullChar
        If settings.trusted_connection Then dsnBuffer &= "Trusted_Connection=Yes" & ControlChars.NullChar
        dsnBuffer &= "Server=" & settings.server & ControlChars.NullChar
        ' An empty database setting falls back to the DSN name itself.
        If settings.database = "" Then
            dsnBuffer &= "Database=" & odbcName & ControlChars.NullChar
        Else
            dsnBuffer &= "Database=" & settings.database & ControlChars.NullChar
        End If

        If tipo = Enumerations.DataSourceType.User Then
            ' The result of the remove is overwritten by the add below, so a DSN that did not
            ' exist yet does not stop creation.
            res = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_REMOVE_DSN, sdriver, dsnBuffer)
        Else
            res = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_REMOVE_SYS_DSN, sdriver, dsnBuffer)
        End If


        'True = success, false = failure
        If tipo = Enumerations.DataSourceType.User Then
            res = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_ADD_DSN, sdriver, dsnBuffer)
        Else
            res = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_ADD_SYS_DSN, sdriver, dsnBuffer)
        End If

        If res <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses the DSN scope from the Windows identity: members of the Administrators role get a
    ''' system DSN in the machine hive, everyone else a user DSN.
    ''' </summary>
    Public Function CreateDSN(ByVal settings As ODBCPluginParameters, ByVal odbcName As String) As Boolean
        ' detect user type (administrator or user)
        My.User.InitializeWithWindowsUser()

        Dim userType As Enumerations.DataSourceType
        If My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator) Then
            userType = Enumerations.DataSourceType.System
        Else
            userType = Enumerations.DataSourceType.User
        End If

        Return CreateDSN(settings, odbcName, userType)
    End Function

    ''' <summary>
    ''' Sets the step caption and enables Next only when a server is already shown. While no DSN has
    ''' been chosen, it derives the project's DSN name and looks it up. A SQL Server DSN that is
    ''' found pre-fills the server and authentication mode. When none is found, the step defaults to
    ''' trusted authentication and starts the server search once.
    ''' </summary>
    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        ' Override default ENTER for Step2
        SetMainCaption.Invoke(StartClass.GetXmlMessage("STEP2_Caption"))

        Dim odbcSelected As String = ""

        If SqlInstancesComboBox.Text = "" Then
            SetNavigationButtons.Invoke(False, Enumerations.NavigationButtons.NextButton)
        Else
            SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.NextButton)
        End If

        If StartClass.projectSettings.selectedDSN = "" Then
            ' The name is the project file name without its extension plus "_OEE": "Line1.prj" has
            ' length 9 and extension length 4, so Substring(0, 5) gives "Line1", which becomes
            ' "Line1_OEE".
            odbcSelected = StartClass.projectSettings.ProjectFileInfoObj.Name.Substring(0, StartClass.projectSettings.ProjectFileInfoObj.Name.Length - StartClass.projectSettings.ProjectFileInfoObj.Extension.Length)
            odbcSelected &= "_OEE"
            '
            ' test if odbc exists
            ' we use searching on the registry
            '
            Dim odbc As OdbcKey = FindOdbc(odbcSelected)
            If Not odbc Is Nothing Then
                ' Only SQL Server DSNs are reused; any other driver leaves the form and the Next
                ' state as set above.
                If odbc.dbDriver.Contains("SQL Server") Then
                    SqlInstancesComboBox.Text = odbc.dbServerInstance
                    If odbc.trusted_connection Then
                        ' Credentials are cleared in both branches; a trusted DSN also hides the
                        ' input boxes.
                        trustedCheckBox.CheckState = CheckState.Checked

                        usernameTextBox.Text = ""
                        usernameTextBox.Visible = False
                        passwordTextBox.Text = ""
                        passwordTextBox.Visible = False
                    Else
                        trustedCheckBox.CheckState = CheckState.Unchecked

                        usernameTextBox.Text = ""
                        usernameTextBox.Visible = True
                        passwordTextBox.Text = ""
                        passwordTextBox.Visible = True
                    End If
                    ' Records the instance for later steps, before the user has confirmed it in
                    ' ExitAction.
                    StartClass.projectSettings.dbServerInstance = odbc.dbServerInstance
                    SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.NextButton)
                End If
            Else
                trustedCheckBox.CheckState = CheckState.Checked
                ' The guard stops a second search while one is running or after the combo already
                ' has a list. RunWorkerCompleted restores the cursor.
                If Not BackgroundWorker1.IsBusy And SqlInstancesComboBox.DataSource Is Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    BackgroundWorker1.RunWorkerAsync()
                End If
                ' Shown right after the worker starts, so the user knows to pick a server once the
                ' list arrives.
                MsgBox(StartClass.GetXmlMessage("Attenzione, ricerca dei server SQL disponibili in corso! ") &
                       vbCrLf & StartClass.GetXmlMessage("Al termine della ricerca sarà necessario selezionare il Server SQL dalla Combo Box."),
                       MsgBoxStyle.Exclamation, "Wizard OEE")
            End If
        End If

        ' EnterAction always returns 0. ExitAction uses 1 for every rejection and 0 otherwise.
        Return 0
    End Function

    ''' <summary>
    ''' Looks for "&lt;tipoPlugin&gt;.settings" in the project data path, or in a Data folder beside
    ''' the project file when that path is empty. It reads the file into pluginSettings and creates
    ''' a DSN whose scope follows the user's role. Returns False if the file is absent, cannot be
    ''' parsed or the DSN cannot be created.
    ''' </summary>
    Private Function CreateMoviconDefaultProjectDSN(ByVal tipoPlugin As String, ByVal odbcName As String) As Boolean
        Dim pluginSettingsFile As FileInfo

        ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so an empty path
        ' also takes the fallback branch.
        If StartClass.projectSettings.ProjectDataPath <> Nothing Then
            pluginSettingsFile = New FileInfo(Path.Combine(StartClass.projectSettings.ProjectDataPath, tipoPlugin & ".settings"))
        Else
            pluginSettingsFile = New FileInfo(Path.Combine(StartClass.projectSettings.ProjectFileInfoObj.DirectoryName & "\Data", tipoPlugin & ".settings"))
        End If

        If pluginSettingsFile.Exists Then
            ' pluginSettings is passed ByRef, so an instance created inside the reader is stored
            ' back into the field.
            If ReadMoviconOdbcPluginSettings(pluginSettingsFile, pluginSettings) Then
                If CreateDSN(pluginSettings, odbcName) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Expects a root element named "parameters"; each child element carries its key in a "text"
    ''' attribute and its value as inner text. Returns True once the root is found, even if no key
    ''' matched. Returns False when the root has another name or any exception occurs, for example a
    ''' child without a "text" attribute. Values read before such an exception stay in settings.
    ''' </summary>
    Private Function ReadMoviconOdbcPluginSettings(ByVal settingsFileInfo As FileInfo, ByRef settings As ODBCPluginParameters) As Boolean

        ' settings is created before the existence check, so the caller's reference is never
        ' Nothing after this call, even when it returns False.
        If settings Is Nothing Then
            settings = New ODBCPluginParameters
        End If

        If settingsFileInfo.Exists = False Then Return False

        Try

            Dim xmlDocument As New XmlDocument
            ' With no resolver, external resources referenced by the file, such as a DTD, are not
            ' fetched while loading.
            xmlDocument.XmlResolver = Nothing

            xmlDocument.Load(settingsFileInfo.FullName)

            Dim nodeListParam As XmlNodeList = xmlDocument.SelectNodes("parameters")

            If nodeListParam.Count > 0 Then
                For Each node As XmlNode In nodeListParam
                    ' Each child of the root is cast to XmlElement, so a comment or text node
                    ' among them raises an exception and the method returns False.
                    For Each xmlElement As XmlElement In node
                        Dim attribute As XmlAttribute = xmlElement.GetAttributeNode("text")

                        Select Case attribute.Value
                            Case "Driver"
                                settings.driver = xmlElement.InnerText
                            Case "SERVER"
                                settings.server = xmlElement.InnerText
                            Case "DATABASE"
                                settings.database = xmlElement.InnerText
                            Case "Trusted_Connection"
                                ' Only inner text equal to "yes" sets a trusted connection; any
                                ' other text clears it.
                                settings.trusted_connection = (xmlElement.InnerText = "yes")

                        End Select
                    Next
                Next

                Return True

            Else
                Return False
            End If


        Catch ex As Exception

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Checks a DSN-based connection through ODBC. The server must be version 10.50 or later, and
    ''' the login must have CREATE ANY DATABASE. The major version is written to
    ''' projectSettings.sqlVersion. Every failure, including an exception, shows a message and
    ''' returns False.
    ''' </summary>
    Public Function TestOdbcConnection(ByVal connectionString As String) As Boolean
        Dim sqlText As String

        Try
            Using cn As New Odbc.OdbcConnection(connectionString)

                sqlText = "SELECT SERVERPROPERTY('productversion'), SERVERPROPERTY ('productlevel'), SERVERPROPERTY ('edition')"

                Using cmd As New Odbc.OdbcCommand(sqlText, cn)

                    Dim breakingVerString() As String
                    Dim aReader As Odbc.OdbcDataReader
                    Dim permission As String

                    cn.Open()

                    aReader = cmd.ExecuteReader
                    Using aReader
                        ' Read is called before HasRows, which reports whether the result has any
                        ' row at all. With no row, the version check is skipped.
                        aReader.Read()
                        If aReader.HasRows Then
                            ' For "10.50.1600.1" the parts are 10 and 50, which passes;
                            ' "10.0.5500.0" gives 10 and 0, which fails; "11.0.2100.60" passes on
                            ' the major number alone.
                            breakingVerString = aReader.Item(0).ToString.Split(".")

                            ' Stored before the version check, so a server that is then rejected
                            ' still leaves its major version here.
                            StartClass.projectSettings.sqlVersion = Convert.ToInt32(breakingVerString(0))
                            If Not (Convert.ToInt32(breakingVerString(0)) > 10 Or (Convert.ToInt32(breakingVerString(0)) = 10 And Convert.ToInt32(breakingVerString(1)) >= 50)) Then
                                MsgBox(StartClass.GetXmlMessage("Versione server SQL dell'ODBC selezionato inferiore alle specifiche minime richieste!") &
                                   vbCrLf & StartClass.GetXmlMessage("Selezionare un'altra connessione ODBC."),
                                       MsgBoxStyle.OkOnly)
                                Return False
                            End If

                        End If
                    End Using

                    sqlText = "SELECT HAS_PERMS_BY_NAME('', '', 'CREATE ANY DATABASE')"
                    ' Reuses the same command on the open connection. The first reader has already
                    ' been disposed by its Using block, since a connection allows only one open
                    ' reader at a time.
                    cmd.CommandText = sqlText
                    aReader = cmd.ExecuteReader
                    Using aReader

                        If aReader.HasRows Then

                            While aReader.Read
                                ' A NULL result arrives as DBNull, not Nothing, so it passes this
                                ' test. Its ToString is "", which fails the "1" comparison and
                                ' rejects the connection.
                                If Not aReader.Item(0) Is Nothing Then
                                    permission = aReader.Item(0).ToString

                                    Console.WriteLine(String.Format("permission = {0}", aReader.Item(0).ToString))
                                    If permission <> "1" Then
                                        MsgBox(StartClass.GetXmlMessage("L'utente della connessione ODBC non ha sufficienti permessi per proseguire!") &
                                               vbCrLf & StartClass.GetXmlMessage("Selezionare un'altra connessione ODBC."),
                                               MsgBoxStyle.OkOnly)
                                        Return False
                                    End If
                                End If
                            End While
                        End If

                    End Using
                End Using
            End Using


        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Impossibile accedere al Database. Verificare che la connessione ODBC sia configurata correttamente. ") & vbCrLf & StartClass.GetXmlMessage("Eccezione: ") & ex.Message & ".", MsgBoxStyle.OkOnly)
            Return False
        End Try

        ' Reached when both checks passed, or when the queries returned no rows.
        Return True
    End Function

    ''' <summary>
    ''' Runs the same version and permission checks as TestOdbcConnection, but through SqlClient and
    ''' without storing sqlVersion. ExitAction calls it against master before creating anything.
    ''' </summary>
    Public Function TestSql_VersionPermission(ByVal connectionString As String) As Boolean
        Dim sqlText As String

        Try
            Using cn As New SqlClient.SqlConnection(connectionString)

                sqlText = "SELECT SERVERPROPERTY('productversion'), SERVERPROPERTY ('productlevel'), SERVERPROPERTY ('edition')"

                Using cmd As New SqlCommand(sqlText, cn)

                    Dim breakingVerString() As String
                    Dim aReader As SqlDataReader
                    Dim permission As String

                    cn.Open()

                    aReader = cmd.ExecuteReader
                    Using aReader
                        aReader.Read()
                        If aReader.HasRows Then
                            breakingVerString = aReader.Item(0).ToString.Split(".")

                            If Not (Convert.ToInt32(breakingVerString(0)) > 10 Or (Convert.ToInt32(breakingVerString(0)) = 10 And Convert.ToInt32(breakingVerString(1)) >= 50)) Then
                                MsgBox(StartClass.GetXmlMessage("Versione server SQL selezionato inferiore alle specifiche minime richieste!") &
                                   vbCrLf & StartClass.GetXmlMessage("Selezionare un'altro Server."),
                                       MsgBoxStyle.OkOnly)
                                Return False
                            End If

                        End If
                    End Using

                    sqlText = "SELECT HAS_PERMS_BY_NAME('', '', 'CREATE ANY DATABASE')"
                    cmd.CommandText = sqlText
                    aReader = cmd.ExecuteReader
                    Using aReader

                        If aReader.HasRows Then

                            While aReader.Read
                                If Not aReader.Item(0) Is Nothing Then
                                    permission = aReader.Item(0).ToString

                                    Console.WriteLine(String.Format("permission = {0}", aReader.Item(0).ToString))
                                    If permission <> "1" Then
                                        MsgBox(StartClass.GetXmlMessage("L'utente della connessione SQL non ha sufficienti permessi per proseguire!") &
                                               vbCrLf & StartClass.GetXmlMessage("Selezionare un'altro Server."),
                                               MsgBoxStyle.OkOnly)
                                        Return False
                                    End If
                                End If
                            End While
                        End If

                    End Using
                End Using
            End Using


        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Impossibile accedere al Database. Verificare la corretta configurazione del Database e dei parametri forniti. ") & vbCrLf & StartClass.GetXmlMessage("Eccezione: ") & ex.Message & ".", MsgBoxStyle.OkOnly)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns True when sysdatabases has a row with that name. A connection or query failure shows
    ''' a message and also returns False, which sends ExitAction into its restore path.
    ''' </summary>
    Public Function TestSql_ExistDatabase(ByVal connectionString As String, ByVal dbname As String) As Boolean
        Dim sqlText As String

        Try
            Dim ris As Boolean

            Using cn As New SqlClient.SqlConnection(connectionString)

                sqlText = "select * from sysdatabases where name = @name"

                Using cmd As New SqlCommand(sqlText, cn)
                    ' A Nothing name becomes an empty string, so the parameter always has a value
                    ' and simply matches no database.
                    cmd.Parameters.AddWithValue("@name", If(dbname, String.Empty))

                    cn.Open()

                    Using aReader As SqlDataReader = cmd.ExecuteReader

                        aReader.Read()
                        If aReader.HasRows Then
                            ris = True
                        Else
                            ris = False
                        End If
                    End Using
                    Return ris
                End Using
            End Using

        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Impossibile accedere al Database. Verificare la corretta configurazione del Database e dei parametri forniti. ") & vbCrLf & StartClass.GetXmlMessage("Eccezione: ") & ex.Message & ".", MsgBoxStyle.OkOnly)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Restores the project database from "Performance2.bak", kept in a resource folder next to the
    ''' executable. It returns False with a message if the file is absent or the statement fails,
    ''' and True once ExecuteNonQuery completes.
    ''' </summary>
    Public Function RestoreDB(ByVal connectionString As String, ByVal dbname As String) As Boolean

        Dim filePerformance2 As String = Path.Combine(My.Application.Info.DirectoryPath, StartClass.GetXmlMessage("OeeResources") & Path.DirectorySeparatorChar & "Performance2.bak")
        Dim fileTest As FileInfo
        Dim sqlcmd As String

        fileTest = New FileInfo(filePerformance2)

        If Not fileTest.Exists Then
            MsgBox("Impossibile trovare il file performance2.bak per il restore del Database!", MsgBoxStyle.Exclamation, "Wizard OEE")
            Return False
        End If


        Try
            Using cn As New SqlClient.SqlConnection(connectionString)

                ' The statement text comes from the resources; the database name and the backup
                ' path are supplied as format arguments 0 and 1.
                sqlcmd = String.Format(My.Resources.movicon_SQL_RestoreDB, dbname, filePerformance2)

                Using cmd As New SqlCommand(sqlcmd, cn)
                    cn.Open()

                    cmd.ExecuteNonQuery()

                    Return True
                End Using
            End Using


        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Impossibile accedere al Database. Verificare la corretta configurazione del Database e dei parametri forniti. ") & vbCrLf & StartClass.GetXmlMessage("Eccezione: ") & ex.Message & ".", MsgBoxStyle.Exclamation, "Wizard OEE")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Refreshes the DSN list, which also rebuilds OdbcNameComboBox and clears its selection, then
    ''' reports whether the name is listed.
    ''' </summary>
    Private Function IsDsnCompatible(ByVal dsnName As String) As Boolean

        UpdateOdbcDSN()

        If memOdbc.DsnList.ContainsKey(dsnName) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Validates the form, checks the server, restores the database if the user agrees, then
    ''' creates and tests the DSN and saves the settings. Each rejection shows a message and returns
    ''' 1.
    ''' </summary>
    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        If SqlInstancesComboBox.Text = "" Then
            MsgBox(StartClass.GetXmlMessage("E' necessario selezionare un server SQL!"), MsgBoxStyle.Exclamation, "Wizard OEE")
            Return 1
        End If

        If trustedCheckBox.CheckState = CheckState.Unchecked And
            (usernameTextBox.Text = "" Or passwordTextBox.Text = "") Then
            MsgBox(StartClass.GetXmlMessage("E' necessario fornire User Name e Password!"), MsgBoxStyle.Exclamation, "Wizard OEE")
            Return 1
        End If

        Dim projectName As String = StartClass.projectSettings.ProjectName & "_OEE"

        '
        ' test if odbc connection is available
        '
        Dim serverConn As String
        ' serverConn targets master, so the version, permission and existence checks work before
        ' the project database exists.
        If trustedCheckBox.CheckState = CheckState.Checked Then
            serverConn = "Server=" & Me.SqlInstancesComboBox.Text & ";"
            serverConn &= "Database=master;Trusted_Connection=True;"

        Else
            serverConn = "Server=" & Me.SqlInstancesComboBox.Text & ";"
            serverConn &= "Database=master;"
            serverConn &= "User Id=" & Me.usernameTextBox.Text & ";"
            serverConn &= "Password=" & Me.passwordTextBox.Text & ";"
        End If

        ' For server "HOST\SQLEXPRESS", project "Line1" and trusted authentication:
        ' Server=HOST\SQLEXPRESS;Database=Line1_OEE;Trusted_Connection=True;.
        Dim connString As String
        Dim oeeDb As String = StartClass.projectSettings.ProjectName & "_OEE"
        If trustedCheckBox.CheckState = CheckState.Checked Then
            connString = "Server=" & Me.SqlInstancesComboBox.Text & ";"
            connString &= "Database=" & oeeDb & ";Trusted_Connection=True;"

        Else
            connString = "Server=" & Me.SqlInstancesComboBox.Text & ";"
            connString &= "Database=" & oeeDb & ";"
            connString &= "User Id=" & Me.usernameTextBox.Text & ";"
            connString &= "Password=" & Me.passwordTextBox.Text & ";"
        End If

        ' Stored before any test, so this value stays set even if a later check rejects the step.
        StartClass.projectSettings.connectionStringSQL = connString
        If Not TestSql_VersionPermission(serverConn) Then Return 1
        If Not TestSql_ExistDatabase(serverConn, oeeDb) Then
            ' Controllo se il server selezionato è in locale oopure è un server remoto
            Dim server As String = SqlInstancesComboBox.Text
            Dim finalServer As String()
            ' The part before the backslash, with parentheses removed, decides whether the server
            ' is local. "(local)\SQLEXPRESS" gives "local", and "HOST\INST" on machine HOST gives
            ' the machine name; both are allowed. "SRV02\INST" is refused, because the backup file
            ' path refers to this machine.
            finalServer = server.Split("\")
            If Not finalServer(0) Is Nothing Then
                server = finalServer(0)
                server = server.Replace("(", "")
                server = server.Replace(")", "")

                If Not server.ToLower.Contains("local") AndAlso server.ToLower <> My.Computer.Name.ToLower Then
                    MsgBox(StartClass.GetXmlMessage("E' stato selezionato un server SQL remoto. Impossibile fare il restore del DB da Wizard!"), MsgBoxStyle.Exclamation, "Wizard OEE")
                    Return 1
                End If
            End If

            ' Answering No leaves the user on this step without creating anything.
            If MsgBox(String.Format(StartClass.GetXmlMessage("Database: {0} inesistente. Procedo con la creazione?"),
                      projectName), MsgBoxStyle.YesNo, "Wizard OEE") = MsgBoxResult.Yes Then

                ' Each path out of this block resets the cursor before returning or continuing.
                Me.Cursor = Cursors.WaitCursor
                If Not RestoreDB(serverConn, oeeDb) Then
                    Me.Cursor = Cursors.Default
                    MsgBox(StartClass.GetXmlMessage("Impossibile effettuare il restore del DB OEE!"), MsgBoxStyle.Exclamation, "Wizard OEE")
                    Return 1
                End If
                Me.Cursor = Cursors.Default
            Else 'Non voglio creare il database
                Me.Cursor = Cursors.Default
                Return 1
            End If

        End If

        Dim odbcConnString As String

        Try

            ' These settings are written before the DSN is created and tested, so they persist
            ' even when the step later rejects.
            StartClass.projectSettings.dbServerInstance = Me.SqlInstancesComboBox.Text

            StartClass.projectSettings.dbName = oeeDb

            ' Example without trusted authentication: "Dsn=Line1_OEE;uid=op;pwd=x". The DSN name
            ' is the same as the database name.
            odbcConnString = "Dsn=" & oeeDb

            If trustedCheckBox.CheckState <> CheckState.Checked Then
                odbcConnString &= ";uid=" & usernameTextBox.Text
                odbcConnString &= ";pwd=" & passwordTextBox.Text
            End If

            If pluginSettings Is Nothing Then
                pluginSettings = New ODBCPluginParameters
            End If
            pluginSettings.server = Me.SqlInstancesComboBox.Text
            pluginSettings.database = oeeDb
            ' CheckState converts to Boolean by value: Unchecked (0) gives False, Checked (1)
            ' gives True.
            pluginSettings.trusted_connection = trustedCheckBox.CheckState
            ' Names the ODBC driver for SQLConfigDataSourceW. It also contains "SQL Server", which
            ' EnterAction requires before reusing this DSN on a later visit.
            pluginSettings.driver = "SQL Server"

            If Not CreateDSN(pluginSettings, oeeDb) Then
                MsgBox(String.Format(StartClass.GetXmlMessage("Impossibile creare o modificare DSN ODBC: {0}!"), oeeDb), MsgBoxStyle.Exclamation, "Wizard OEE")
                Return 1
            End If

            ' Only a DSN that passes the ODBC test sets selectedDSN. A non-empty selectedDSN makes
            ' EnterAction skip the registry lookup on later visits.
            If TestOdbcConnection(odbcConnString) Then

                StartClass.projectSettings.connectionString = odbcConnString
                StartClass.projectSettings.selectedDSN = oeeDb

                If StartClass.projectSettings.odbcSelectedValues Is Nothing Then
                    StartClass.projectSettings.odbcSelectedValues = New OdbcSelectedKey
                End If

                ' Both branches store the same DSN, database and driver; only a non-trusted
                ' connection keeps a user name and password.
                If trustedCheckBox.CheckState = CheckState.Checked Then
                    StartClass.projectSettings.odbcSelectedValues.DsnName = oeeDb
                    StartClass.projectSettings.odbcSelectedValues.database = oeeDb
                    StartClass.projectSettings.odbcSelectedValues.trusted_connection = True
                    StartClass.projectSettings.odbcSelectedValues.user = ""
                    StartClass.projectSettings.odbcSelectedValues.password = ""
                    StartClass.projectSettings.odbcSelectedValues.driver = pluginSettings.driver
                Else
                    StartClass.projectSettings.odbcSelectedValues.DsnName = oeeDb
                    StartClass.projectSettings.odbcSelectedValues.database = oeeDb
                    StartClass.projectSettings.odbcSelectedValues.trusted_connection = False
                    StartClass.projectSettings.odbcSelectedValues.user = usernameTextBox.Text
                    StartClass.projectSettings.odbcSelectedValues.password = passwordTextBox.Text
                    StartClass.projectSettings.odbcSelectedValues.driver = pluginSettings.driver
                End If

            Else
                MsgBox(StartClass.GetXmlMessage("La connessione selezionata non è conforme ai requisiti. ") & vbCrLf &
                       StartClass.GetXmlMessage("E' necessario selezionare un'altra connessione."), MsgBoxStyle.Exclamation, "Wizard OEE")
                Return 1
            End If
        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Eccezione: ") & ex.Message)
        End Try

        Return 0
    End Function

    Public ReadOnly Property Description() As String Implements IWizardUserControl.Description
        Get
            Return _description
        End Get
    End Property

    Public ReadOnly Property ShowNavigateCancel() As Boolean Implements IWizardUserControl.ShowNavigateCancel
        Get
            Return _ShowNavigateCancel
        End Get
    End Property

    Public ReadOnly Property ShowNavigateFinish() As Boolean Implements IWizardUserControl.ShowNavigateFinish
        Get
            Return _ShowNavigateFinish
        End Get
    End Property

    Public ReadOnly Property ShowNavigateNext() As Boolean Implements IWizardUserControl.ShowNavigateNext
        Get
            Return _ShowNavigateNext
        End Get
    End Property

    Public ReadOnly Property ShowNavigatePrevious() As Boolean Implements IWizardUserControl.ShowNavigatePrevious
        Get
            Return _ShowNavigatePrevious
        End Get
    End Property

    Public ReadOnly Property StepCaption() As String Implements IWizardUserControl.StepCaption
        Get
            Return _StepCaption
        End Get
    End Property


    ''' <summary>
    ''' Backing values for the IWizardUserControl properties above; they are fixed for the lifetime
    ''' of the control.
    ''' </summary>
    Private _description As String = "STEP2: configura ODBC e Connection "

    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Set ODBC Connection"

    Private count As Integer = 0


    ''' <summary>
    ''' memOdbc mirrors the DSN entries listed in OdbcNameComboBox. memSelectedKey holds the DSN
    ''' chosen there or created through the dialog. pluginSettings holds the parameters passed to
    ''' CreateDSN.
    ''' </summary>
    Public memOdbc As OdbcDsnList
    Public memSelectedKey As OdbcSelectedKey
    Public pluginSettings As ODBCPluginParameters


    ''' <summary>
    ''' Supplied by the host through the constructor and invoked without a Nothing check, so they
    ''' must be set before any handler or EnterAction runs.
    ''' </summary>
    Private SetNavigationButtons As DelegateEnableBtn
    Private SetMainCaption As DelegateChangeMainCaption

    Private Sub ucStep2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Label3.Text = StartClass.GetXmlMessage("Seleziona Server SQL:")
    End Sub
    '-------------------------------------------------------------------------
    '-         ODBC DSN KEY Refresh
    '-------------------------------------------------------------------------
    Private Sub UpdateOdbcDSN()
        ' Rebuilds the combo from memOdbc.DsnList as "name (type)". Entries with an empty key are
        ' skipped. Combo indexes match list indexes only when no key is empty, and the selection
        ' handlers rely on that match.
        If memOdbc Is Nothing Then
            memOdbc = New OdbcDsnList
        End If
        memOdbc.Refresh()

        OdbcNameComboBox.Items.Clear()
        If memOdbc.DsnList.Count > 0 Then

            For i As Integer = 0 To memOdbc.DsnList.Count - 1
                Dim odbcKey As String = memOdbc.DsnList.GetKey(i)
                Dim odbcType As String = memOdbc.DsnList.GetByIndex(i).ToString
                If odbcKey <> "" Then OdbcNameComboBox.Items.Add(odbcKey & " (" & odbcType & ")")
            Next

        End If
    End Sub

    ''' <summary>
    ''' Stores the host's navigation and caption delegates, then creates empty DSN and selection
    ''' holders so that the handlers can use them at once.
    ''' </summary>
    Public Sub New(ByVal delEnable As DelegateEnableBtn, ByVal delChangeCaption As DelegateChangeMainCaption)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        SetNavigationButtons = delEnable
        SetMainCaption = delChangeCaption


        memOdbc = New OdbcDsnList
        memSelectedKey = New OdbcSelectedKey

    End Sub

    ''' <summary>
    ''' Copies the chosen entry's name and type into memSelectedKey and clears stored credentials,
    ''' because a new DSN has been picked. Next is enabled even when the index is out of range.
    ''' </summary>
    Private Sub OdbcNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OdbcNameComboBox.SelectedIndexChanged

        If OdbcNameComboBox.SelectedIndex >= 0 And memOdbc.DsnList.Count > OdbcNameComboBox.SelectedIndex Then
            memSelectedKey.DsnName = memOdbc.DsnList.GetKey(OdbcNameComboBox.SelectedIndex)
            memSelectedKey.type = CType(memOdbc.DsnList.GetByIndex(OdbcNameComboBox.SelectedIndex), Enumerations.DataSourceType)

            TextBox1.Text = memSelectedKey.DsnName & "  " & memSelectedKey.type.ToString

            memSelectedKey.user = ""
            memSelectedKey.password = ""

        End If
        SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.NextButton)
    End Sub

    ''' <summary>
    ''' Asks SqlDataSourceEnumerator for the instances visible on the network, which can take
    ''' several seconds. Returns the names sorted, so the result depends on which servers answer the
    ''' broadcast.
    ''' </summary>
    Private Function GetSqlServerList() As String()
        Dim list As New List(Of String)
        Dim currentServer As String = String.Empty

        Dim dataSources As DataTable = SqlDataSourceEnumerator.Instance.GetDataSources()

        For Each row As DataRow In dataSources.Rows
            currentServer = String.Empty
            currentServer = CType(row("ServerName"), String)
            ' A default instance has an empty or DBNull InstanceName, whose ToString is "", so
            ' only the server name is used; "HOST" with "SQLEXPRESS" gives "HOST\SQLEXPRESS".
            If row("InstanceName").ToString.Length > 0 Then
                currentServer = currentServer & "\" & row("InstanceName")
            End If
            list.Add(currentServer)
        Next row

        list.Sort()
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Opens the driver manager's data source dialog, owned by the button's parent window, and
    ''' reads back the connection string it returns. A DSN is accepted only if it then appears in
    ''' the refreshed list.
    ''' </summary>
    Private Sub btnNewODBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewODBC.Click
        Dim parHandle As IntPtr = TryCast(sender, Control).Parent.Handle

        Dim cnString As String = VisualizzaDialog(parHandle)
        Dim elem As DsnMembers = ParseOdbcString(cnString)

        '
        ' Save actual combobox dsn, that in case of unworkable connection will be reverted
        '
        Dim revertDSN As Integer = OdbcNameComboBox.SelectedIndex

        ' IsDsnCompatible rebuilds the combo and clears its selection, so the saved index is
        ' written back on every rejection.
        If Not IsDsnCompatible(elem.Dsn) Then
            MsgBox(StartClass.GetXmlMessage("La connessione creata non è compatibile con i requisiti minimi."))
            OdbcNameComboBox.SelectedIndex = revertDSN
            Exit Sub
        Else
            If MsgBox(StartClass.GetXmlMessage("Vuoi utilizzare la connessione creata per proseguire?"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                OdbcNameComboBox.SelectedIndex = revertDSN
                Exit Sub
            End If
        End If
        '
        '  Update DSN connections, and restore last user choice
        '
        UpdateOdbcDSN()

        ' Selecting the new entry raises SelectedIndexChanged, which clears the stored user and
        ' password. That is why the parsed credentials are assigned only after this.
        If (memOdbc.DsnList.ContainsKey(elem.Dsn)) Then
            OdbcNameComboBox.SelectedIndex = memOdbc.DsnList.IndexOfKey(elem.Dsn)

        End If

        memSelectedKey.user = elem.Uid
        memSelectedKey.password = elem.Pwd
        memSelectedKey.DsnName = elem.Dsn

    End Sub

    Private Function ParseOdbcString(ByVal cnStr As String) As DsnMembers
        Dim result As DsnMembers
        result.Dsn = ""
        result.Pwd = ""
        result.Uid = ""

        ' Pairs are split on ";" and then "=". A key is recognised when the upper-cased pair
        ' contains "DSN", "UID" or "PWD". For example, "DSN=Line1;UID=op;PWD=x" gives Dsn "Line1",
        ' Uid "op", Pwd "x". Keys that are absent stay empty.
        Dim members As List(Of String) = cnStr.Split(";"c).ToList()
        ' Every pair whose upper-cased text contains a key is used, and later pairs overwrite
        ' earlier ones; "FILEDSN=a" also sets Dsn. An empty input yields one empty item and leaves
        ' all three fields empty.
        For Each item As String In members
            If item.ToUpper.Contains("DSN") Then
                Dim elements As List(Of String) = item.Split("="c).ToList
                If elements.Count >= 1 Then
                    result.Dsn = elements(1)
                End If
            End If
            If item.ToUpper.Contains("UID") Then
                Dim elements As List(Of String) = item.Split("="c).ToList
                If elements.Count >= 1 Then
                    result.Uid = elements(1)
                End If
            End If
            If item.ToUpper.Contains("PWD") Then
                Dim elements As List(Of String) = item.Split("="c).ToList
                If elements.Count >= 1 Then
                    ' All after the first "=", as a password may hold "=" itself.
                    result.Pwd = String.Join("=", elements.Skip(1))
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Allocates an ODBC environment and connection handle, then lets the driver manager show its
    ''' dialog. Returns the completed connection string, up to 1024 characters, or "" when nothing
    ''' was returned. Failures raise ApplicationException to the caller.
    ''' </summary>
    Public Function VisualizzaDialog(ByVal parHandle As IntPtr) As String
        Dim env As IntPtr = IntPtr.Zero
        Dim dbc As IntPtr = IntPtr.Zero
        Dim hwnd As IntPtr = parHandle

        Dim connStr As String
        Dim ret As Short = 0

        Try
            ret = NativeMethods.SQLAllocEnv(env)
            If Not NativeMethods.SQL_SUCCEEDED(ret) Then
                Throw New ApplicationException(My.Resources.OdbcConnectionUIControl_SQLAllocEnvFailed)
            End If

            ret = NativeMethods.SQLAllocConnect(env, dbc)
            If Not NativeMethods.SQL_SUCCEEDED(ret) Then
                Throw New ApplicationException(My.Resources.OdbcConnectionUIControl_SQLAllocConnectFailed)
            End If

            ' Call SQLDriverConnect with an empty connection string and let the driver manager display the data source dialog.
            Dim connectionString As String = ""
            Dim buffer As New Text.StringBuilder(1024)
            Dim bufferLength As Short = 0
            ' SQL_DRIVER_PROMPT makes the driver manager show its dialog even with an empty
            ' connection string.
            ret = NativeMethods.SQLDriverConnect(dbc, hwnd, connectionString, CType(connectionString.Length, Short), buffer, 1024, bufferLength, NativeMethods.SQL_DRIVER_PROMPT)


            ' On failure, the dialog is called again passing no connection string and 0 for its length.
            If Not NativeMethods.SQL_SUCCEEDED(ret) AndAlso ret <> NativeMethods.SQL_NO_DATA Then
                ret = NativeMethods.SQLDriverConnect(dbc, hwnd, Nothing, 0, buffer, 1024, bufferLength, NativeMethods.SQL_DRIVER_PROMPT)
            End If


            ' SQL_NO_DATA, which ODBC returns when the user cancels the dialog, is not treated as
            ' an error; the empty buffer length then makes the result "".
            If Not NativeMethods.SQL_SUCCEEDED(ret) AndAlso ret <> NativeMethods.SQL_NO_DATA Then
                Throw New ApplicationException(My.Resources.OdbcConnectionUIControl_SQLDriverConnectFailed)
            End If

            ' Only the completed connection string is needed, so the connection the dialog opened
            ' is closed at once.
            NativeMethods.SQLDisconnect(dbc)

            If bufferLength > 0 Then
                connStr = buffer.ToString()
            Else
                connStr = ""
            End If
            Return connStr

        Finally
            ' Releases whichever handles were allocated, connection before environment, on both
            ' normal return and exception.
            If dbc <> IntPtr.Zero Then
                NativeMethods.SQLFreeConnect(dbc)
            End If

            If env <> IntPtr.Zero Then
                NativeMethods.SQLFreeEnv(env)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opening the list before the background search has finished runs the search synchronously on
    ''' the UI thread. FindString preselects the first entry that starts with the machine name, or
    ''' nothing when none matches.
    ''' </summary>
    Private Sub SqlInstancesComboBox_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles SqlInstancesComboBox.DropDown
        ' Carica lista di server SQL presenti in rete. Da lanciare in parallelo.
        If SqlInstancesComboBox.DataSource Is Nothing Then
            Me.Cursor = Cursors.WaitCursor
            Dim sList As String()
            sList = GetSqlServerList()

            If sList.Length > 0 Then
                SqlInstancesComboBox.DataSource = sList
                SqlInstancesComboBox.SelectedIndex = SqlInstancesComboBox.FindString(System.Environment.MachineName)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Leaves Result unset when no server answers, so RunWorkerCompleted keeps the combo unbound.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        If SqlInstancesComboBox.DataSource Is Nothing Then
            Dim sList As String()
            sList = GetSqlServerList()

            If sList.Length > 0 Then
                e.Result = sList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the found servers to the combo and preselects the local machine, as the DropDown
    ''' handler does. The cursor set by EnterAction is restored whether or not servers were found.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Dim lista As String()
            ' No server found leaves Result unset, and the list empty.
            If e.Result Is Nothing Then Exit Try
            lista = CType(e.Result, String())

            If lista.Length > 0 Then
                SqlInstancesComboBox.DataSource = lista
                SqlInstancesComboBox.SelectedIndex = SqlInstancesComboBox.FindString(System.Environment.MachineName)
            End If
        Catch ex As Exception
            MsgBox(StartClass.GetXmlMessage("Step2, RunWorkerCompleted eccezione: " & ex.Message))
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the user name and password fields only for SQL authentication. ExitAction requires
    ''' both fields to be filled when the box is unchecked.
    ''' </summary>
    Private Sub trustedCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles trustedCheckBox.CheckedChanged
        If trustedCheckBox.CheckState = CheckState.Checked Then
            usernameTextBox.Visible = False
            passwordTextBox.Visible = False
            LabelUsername.Visible = False
            LabelPassword.Visible = False
        Else
            usernameTextBox.Visible = True
            passwordTextBox.Visible = True
            LabelUsername.Visible = True
            LabelPassword.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Any server selection enables Next; ExitAction still refuses the step while the combo text is
    ''' empty.
    ''' </summary>
    Private Sub SqlInstancesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SqlInstancesComboBox.SelectedIndexChanged
        SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.NextButton)
    End Sub

End Class
