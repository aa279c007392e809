Imports WizardBaseTemplate

''' <summary>
''' Page 2 of the wizard against the SQL Server stand-in.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DatabaseSetupTests

    <Test>
    Public Sub Step2_RestoresMissingDatabase_AndConnectsThroughItsDsn()
        ' The database is dropped first, so the restore starts from a database that does not
        ' exist. It is dropped again in Finally, so a failed assertion leaves nothing behind.
        Const name As String = "Step2Test_OEE"
        OeeDatabase.Drop(name)
        ' Runs before the page is built, so My.Application describes the wizard's assembly.
        AppHost.StartAs(GetType(StartClass).Assembly)
        Dim page As New ucStep2(Nothing, Nothing)
        Try
            ' The order matters: permission check, database absent, restore, then database
            ' present.
            Assert.IsTrue(page.TestSql_VersionPermission(OeeDatabase.Master))
            Assert.IsFalse(page.TestSql_ExistDatabase(OeeDatabase.Master, name))
            Assert.IsTrue(page.RestoreDB(OeeDatabase.Master, name))
            Assert.IsTrue(page.TestSql_ExistDatabase(OeeDatabase.Master, name))

            ' The user-scope DSN points at the restored database, and the connection test then
            ' reaches it by DSN name with the oee login.
            Dim settings As New ODBCPluginParameters With {.server = "localhost", .database = name, .driver = "SQL Server"}
            Assert.IsTrue(page.CreateDSN(settings, name, Enumerations.DataSourceType.User))
            Assert.IsTrue(page.TestOdbcConnection("Dsn=" & name & ";uid=oee;pwd=oee"))
            ' By the end of these steps the shared project settings hold the server version "11".
            Assert.AreEqual("11", StartClass.projectSettings.sqlVersion)
        Finally
            OeeDatabase.Drop(name)
        End Try
    End Sub

    <Test>
    Public Sub Step2_DataSourceList_NoSelectionOrNoSuchSource_AndAListedNameWithoutItsKey()
        ' The combo ends with no selection. Line1_OEE is then listed under "ODBC Data Sources"
        ' without a key of its own, so FindOdbc reports it absent. Finally removes the value.
        Dim page As New ucStep2(Sub(enabled, button) Return, Nothing)
        page.OdbcNameComboBox.Items.Add("Line1_OEE")
        page.OdbcNameComboBox.SelectedIndex = 0
        page.OdbcNameComboBox.SelectedIndex = -1
        Using list = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            list.SetValue("Line1_OEE", "SQL Server")
            Try
                Assert.IsFalse(page.FindOdbc("Line1_OEE").Exist)
            Finally
                list.DeleteValue("Line1_OEE")
            End Try
        End Using
    End Sub

    <Test>
    Public Sub Step2_RefusesLoginWithoutCreateRight_WrongPassword_AndSecondRestore()
        AppHost.StartAs(GetType(StartClass).Assembly)
        Dim page As New ucStep2(Nothing, Nothing)
        ' Dialogs records each message box, so the three refusals below must give exactly three
        ' messages, in this order.
        Using answers As New Dialogs()
            ' A login without the create right, then a wrong password, then a restore over the
            ' database that already exists.
            Assert.IsFalse(page.TestSql_VersionPermission("Server=localhost;Database=master;User Id=oeeread;Password=oeeread;"))
            Assert.IsFalse(page.TestSql_VersionPermission("Server=localhost;Database=master;User Id=oee;Password=wrong;"))
            Assert.IsFalse(page.RestoreDB(OeeDatabase.Master, OeeDatabase.Name))
            Assert.AreEqual(3, answers.Messages.Count)
            StringAssert.StartsWith("L'utente della connessione SQL non ha sufficienti permessi", answers.Messages(0))
            StringAssert.Contains("Login failed for user 'oee'", answers.Messages(1))
            StringAssert.StartsWith("Impossibile accedere al Database", answers.Messages(2))
        End Using
    End Sub

End Class
