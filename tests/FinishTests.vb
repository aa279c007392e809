Imports System.Xml
Imports WizardBaseTemplate

''' <summary>
''' What Finish writes into a copy of the sample SCADA project, with the machines A, "B 2" and C
''' (mapped on PzTot) and the SQL login of page 2; the report steps use the restored OEE database.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FinishTests

    ''' <summary>
    ''' The test's own copy of the sample project in the temp folder, named after the test. TearDown
    ''' deletes it.
    ''' </summary>
    Private dir As String

    ''' <summary>
    ''' StartClass is shared by every test, so each run reloads the messages and resets the
    ''' settings, machines and IO tables.
    ''' </summary>
    <SetUp>
    Public Sub CopySampleProject()
        AppHost.StartAs(GetType(StartClass).Assembly)
        ' With xMsgOk set, message texts come from OeeMessages.xml. TearDown clears the flag
        ' again.
        StartClass.xMsg.Load(Path.Combine(TestContext.CurrentContext.TestDirectory, "OeeMessages.xml"))
        StartClass.xMsgOk = True
        dir = Path.Combine(Path.GetTempPath(), "FinishTests", TestContext.CurrentContext.Test.Name)
        ' Removes any leftover copy, so CopyDirectory writes into an empty target instead of
        ' meeting existing files.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        My.Computer.FileSystem.CopyDirectory(Path.Combine(RepositoryRoot, "stubs", "scada-project"), dir)
        Dim page As New ucStep1(Nothing, Nothing)
        page.TextBox1.Text = Path.Combine(dir, "OeeDemo.movprj")
        ' Page 1 reads the project chosen in TextBox1, and its ExitAction must return 0.
        Assert.AreEqual(0, page.ExitAction())
        ' Values page 2 would leave: the login oee/oee, the same name for DSN and database, a
        ' local server, version 11, screen type 2 and no report deploy.
        With StartClass.projectSettings
            .odbcSelectedValues = New OdbcSelectedKey With {.user = "oee", .password = "oee"}
            .selectedDSN = OeeDatabase.Name
            .dbName = OeeDatabase.Name
            .dbServerInstance = "localhost"
            .sqlVersion = "11"
            .tipoSinottico = 2
            .deployReport = False
        End With
        ' Cleared so that no machine data from an earlier test carries over.
        StartClass.maccListProperties = Nothing
        StartClass.CommonSubstitutionlist = Nothing
        StartClass.macchList.Clear()
        StartClass.IOTable.Clear()
        ' IDs run from 1 to 3 in list order. ValidateString turns "B 2" into the "B_2" seen in the
        ' OEE_ names.
        For Each name In {"A", "B 2", "C"}
            StartClass.macchList.Add(New MaccSettings With {.ID = StartClass.macchList.Count + 1, .Nome = name, .NomeValidato = StartClass.ValidateString(name)})
            ' IOTable is indexed like macchList, one table per machine. PzTot is mapped to
            ' Press1_PiecesTotal and PzOK is left unmapped as DBNull.
            Dim io As New DataTable
            io.Columns.Add("NomeCampo")
            io.Columns.Add("TagMovicon")
            io.Rows.Add("PzTot", "Press1_PiecesTotal")
            io.Rows.Add("PzOK", DBNull.Value)
            StartClass.IOTable.Add(io)
        Next
    End Sub

    <TearDown>
    Public Sub RemoveCopy()
        StartClass.xMsgOk = False
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Loads the project file with the given extension from the copy, e.g. ".movdlrec" gives
    ''' OeeDemo.movdlrec.
    ''' </summary>
    Private Function Doc(ByVal ext As String) As XmlDocument
        Dim x As New XmlDocument
        x.Load(Path.Combine(dir, "OeeDemo" & ext))
        Return x
    End Function

    ''' <summary>
    ''' Inner text of every node matching xpath, in document order.
    ''' </summary>
    Private Function Texts(ByVal x As XmlNode, ByVal xpath As String) As String()
        Return x.SelectNodes(xpath).Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    <Test>
    Public Sub Crea_DataLogger_WritesOneLoggerPerMachine_AndRewritesItsColumnsOnTheNextRun()
        ' The first run returns one logger name per machine. PzOK of machine A is then mapped and
        ' the loggers are written again. The file must still hold three loggers, and A's PzOK
        ' column must now carry the new tag.
        Assert.AreEqual({"OEE_A", "OEE_B_2", "OEE_C"}, StartClass.Crea_DataLogger().ToArray())
        StartClass.IOTable(0).Rows(1)("TagMovicon") = "Press1_PiecesGood"
        StartClass.Crea_DataLogger()

        Dim dl = Doc(".movdlrec")
        Assert.AreEqual({"OEE_A", "OEE_B_2", "OEE_C"}, Texts(dl, "//DLRecipe/Name"))
        Dim a = dl.SelectSingleNode("//DLRecipe[Name='OEE_A']")
        ' Three fixed columns come first, then the IO fields in table order, the unmapped PzOK
        ' included.
        Assert.AreEqual({"IDResource", "ProdStatus", "commStatus", "PzTot", "PzOK"}, Texts(a, "ColumnList/Column/Name"))
        Assert.AreEqual("Press1_PiecesGood", a.SelectSingleNode("ColumnList/Column[Name='PzOK']/Name/@Variable").Value)
        ' IDResource is bound to the member ID of the machine's variable, so machine A gives
        ' OEE_A:ID.
        Assert.AreEqual("OEE_A:ID", a.SelectSingleNode("ColumnList/Column[Name='IDResource']/Name/@Variable").Value)
        Assert.AreEqual(OeeDatabase.Name, a.SelectSingleNode("DSN").InnerText)
        ' Recording is enabled by OEE_EnableRec_OEE, one of the variables Crea_VariabiliMacchine
        ' lists.
        Assert.AreEqual("OEE_EnableRec_OEE", a.SelectSingleNode("Variables/@EnableTime").Value)
    End Sub

    <Test>
    Public Sub Crea_VariabiliMacchine_WritesMachineVariables_AndSysVarIsListedOnlyTheFirstTime()
        ' Set first, because it becomes the initial value of OEE_CnnString_OEE, which is checked
        ' below.
        StartClass.projectSettings.connectionString = OeeDatabase.OdbcConnection
        Dim names = {"OEE_A", "OEE_B_2", "OEE_C", "OEE_MachineList_OEE", "OEE_CnnString_OEE", "OEE_EnableRec_OEE"}
        ' A second run returns the same names. Crea_Variabile_SysVar returns True only while
        ' _SysVar_ is not yet in the database.
        Assert.AreEqual(names, StartClass.Crea_VariabiliMacchine().ToArray())
        Assert.IsTrue(StartClass.Crea_Variabile_SysVar())
        Assert.AreEqual(names, StartClass.Crea_VariabiliMacchine().ToArray())
        Assert.IsFalse(StartClass.Crea_Variabile_SysVar())

        Dim rt = Doc(".movrealtimedb")
        ' Each count of 1 shows that the second run added no duplicate structure, member or
        ' variable.
        Assert.AreEqual(1, rt.SelectNodes("//StructureList/Structure[Name='OEE_Machine']").Count)
        Assert.AreEqual(1, rt.SelectNodes("//StructureList/Structure[Name='_SysVar_']/MemberList/Member[Name='Second']").Count)
        Assert.AreEqual(1, rt.SelectNodes("//VariableList/Variable[Name='OEE_A']").Count)
        Assert.AreEqual("OEE_Machine", rt.SelectSingleNode("//Variable/Name[.='OEE_B_2']/@StructType").Value)
        Assert.AreEqual("_SysVar_", rt.SelectSingleNode("//Variable/Name[.='_SysVar_']/@StructType").Value)
        ' Each validated name is followed by "|", so the three machines give
        ' "OEE_A|OEE_B_2|OEE_C|".
        Assert.AreEqual("OEE_A|OEE_B_2|OEE_C|", rt.SelectSingleNode("//Variable/Name[.='OEE_MachineList_OEE']/@InitialValue").Value)
        Assert.AreEqual(OeeDatabase.OdbcConnection, rt.SelectSingleNode("//Variable/Name[.='OEE_CnnString_OEE']/@InitialValue").Value)
        Dim members = Doc(".movrtmembers").SelectSingleNode("//Variable[Name='OEE_B_2']/MemberList")
        Assert.AreEqual({"ID", "MachineName", "ProdStatus", "CommStatus"}, Texts(members, "Member/Name"))
        ' MachineName keeps the name as typed, space included, not the validated one.
        Assert.AreEqual("B 2", members.SelectSingleNode("Member/Name[.='MachineName']/@InitialValue").Value)
    End Sub

    <Test>
    Public Sub SetStartUpCommand_AddsTheScriptCommandOnce_AndWriteUpdateVarScriptWritesTheScript()
        ' Both calls succeed, but the project must end with a single startup attribute, n0.
        Assert.IsTrue(StartClass.SetStartUpCommand())
        Assert.IsTrue(StartClass.SetStartUpCommand())
        Assert.IsTrue(StartClass.WriteUpdateVarScript())

        Dim commands = Doc(".movprj").SelectSingleNode("//StartupCommands").Attributes
        Assert.AreEqual(1, commands.Count)
        StringAssert.Contains("script=""OEE_MachineList_OEE""", commands("n0").Value)
        ' The script file is written under RESOURCES\OeeDemo and named after the variable.
        StringAssert.Contains("OEE_MachineList_OEE", File.ReadAllText(Path.Combine(dir, "RESOURCES", "OeeDemo", "OEE_MachineList_OEE.movbas")))
    End Sub

    <Test>
    Public Sub CreateUserForDatalogger_CreatesTheUserInGroupOEE_ThenUpdatesItsPassword()
        ' The second call, with the changed password, updates the existing user in group OEE
        ' rather than adding a second one.
        StartClass.CreateUserForDatalogger()
        StartClass.projectSettings.odbcSelectedValues.password = "new"
        StartClass.CreateUserForDatalogger()

        Dim users = Doc(".movprj").SelectNodes("//UserGroupsList/UserGroup[Name='OEE']/UsersList/User/Name")
        Assert.AreEqual(1, users.Count)
        Assert.AreEqual("oee", users(0).InnerText)
        Assert.AreEqual("new", users(0).Attributes("Password").Value)
    End Sub

    <Test>
    Public Sub EditReportSolution_CopiesTheSolution_AndPointsItAtTheDatabaseAndReportServer()
        ' The report solution is copied into OEE_Reports inside the project copy.
        StartClass.EditReportSolution()

        Dim reports = Path.Combine(dir, "OEE_Reports", "Reports")
        Dim rds As New XmlDocument, rpt As New XmlDocument
        rds.Load(Path.Combine(reports, "DataSource_Performance.rds"))
        rpt.Load(Path.Combine(reports, "Reports_ITA.rptproj"))
        ' The connect string is built from dbServerInstance and dbName.
        Assert.AreEqual("Data Source=localhost;Initial Catalog=" & OeeDatabase.Name, rds.SelectSingleNode("//ConnectString").InnerText)
        Dim options = rpt.SelectSingleNode("//Configuration[Name='Release']/Options")
        ' Texts on the union xpath returns the three options in document order.
        Assert.AreEqual({"http://localhost/ReportServer", "OEE_Performance/ITA", "OEE_Performance"}, Texts(options, "TargetServerURL|TargetFolder|TargetDataSourceFolder"))
        Assert.IsTrue(File.Exists(Path.Combine(reports, "OEE_Detail.rdl")))
        ' The cmd file runs a Release deploy with relative paths, while deployExeArguments uses
        ' the absolute path of the copy for the log.
        StringAssert.EndsWith("devenv.exe"" /deploy Release "".\Reports.sln"" /out "".\log.txt""", File.ReadAllText(Path.Combine(dir, "OEE_Reports", "PublishReport.cmd")))
        StringAssert.EndsWith("OEE_Reports\Reports.sln"" /out """ & Path.Combine(dir, "OEE_Reports") & "\log.txt""", StartClass.projectSettings.deployExeArguments)
    End Sub

    <Test>
    Public Sub CreaSinottico_WritesAScreenPerMachine_WithItsNamesAndWrappingLinks_ThenAsksBeforeOverwriting()
        ' The data loggers and the report solution are written before the screens here.
        ' CreaSinottico returns one screen per machine in list order, plus the common buttons.
        StartClass.Crea_DataLogger()
        StartClass.EditReportSolution()
        Assert.AreEqual({"OEE_A.movscr", "OEE_B_2.movscr", "OEE_C.movscr", "OEE_CommonButtons.movscr"}, StartClass.CreaSinottico().ToArray())

        Dim res = Path.Combine(dir, "RESOURCES", "OeeDemo")
        Dim a = File.ReadAllText(Path.Combine(res, "OEE_A.movscr"))
        ' Screen type 2 gives 1920-wide screens. The Finish-button test picks RadioButton3 and
        ' gets 1024.
        StringAssert.Contains("Width=""1920""", a)
        ' Links wrap around: A points to B_2 and, backwards, to C, and C points forward to A.
        StringAssert.Contains("OpenSynoptic=""OEE_C""", a)
        StringAssert.Contains("OpenSynoptic=""OEE_B_2""", a)
        StringAssert.Contains("Variable=""OEE_A:OEE_Pieces_scrap_multOUT""", a)
        ' No "@" left means every marker of the template was replaced.
        StringAssert.DoesNotContain("@", a)
        StringAssert.Contains("OpenSynoptic=""OEE_A""", File.ReadAllText(Path.Combine(res, "OEE_C.movscr")))
        Dim buttons = File.ReadAllText(Path.Combine(res, "OEE_CommonButtons.movscr"))
        StringAssert.Contains("OpenSynoptic=""OEE_A""", buttons)
        ' The report link is built from the local server and the folder OEE_Performance/ITA, with
        ' each "/" encoded as %2f.
        StringAssert.Contains("OpenLink=""http://localhost/Reports/Pages/Report.aspx?ItemPath=%2fOEE_Performance%2fITA%2fOEE_Detail""", buttons)
        ' The first machine's screen becomes the startup screen.
        Assert.AreEqual("OEE_A", Doc(".movprj").SelectSingleNode("//ProjectExecution/@StartupSynoptic").Value)

        ' A second run finds every screen already there. Answering No to each of the four
        ' overwrite questions writes nothing and returns an empty list.
        Using answers As New Dialogs(DialogResult.No)
            Assert.IsEmpty(StartClass.CreaSinottico())
            Assert.AreEqual("Sinottico OEE_A.movscr esistente. Sovrascivere?", answers.Messages(0))
            Assert.AreEqual(4, answers.Messages.Count)
        End Using
    End Sub

    <Test>
    Public Sub FinishButton_AsksForAScreenType_ThenWritesEverything_DeploysTheReports_AndBacksUpTheDatabase()
        ' The wizard holds only page 11, so Finish runs from that page.
        Dim form As New WizardFormBase("Wizard OEE")
        Dim wizard As New WizardController
        wizard.SetDialog(form)
        Dim page As New ucStep11(form.myDelegateEnableBtn, form.myDelegateChangeMainCaption)
        wizard.AddUserControl(page)
        ' Report publishing goes to "published" inside the copy. The variable is reset once the
        ' wizard returns.
        Environment.SetEnvironmentVariable("OEE_REPORTS_ROOT", Path.Combine(dir, "published"))
        ' Runs once the form is shown. The first Finish has no screen type chosen and must be
        ' refused. The second chooses RadioButton3, enables report deploy and finishes.
        AddHandler form.Shown, Sub()
                                   wizard.Wizard_NavigateFinish(Nothing, EventArgs.Empty)
                                   page.RadioButton3.Checked = True
                                   page.CheckBoxDeplyReport.Checked = True
                                   wizard.Wizard_NavigateFinish(Nothing, EventArgs.Empty)
                               End Sub
        ' Every message box is answered Yes. StartWizard returns after the form closes, and
        ' DialogResult OK shows that the second Finish completed.
        Using answers As New Dialogs(DialogResult.Yes)
            wizard.StartWizard()
            Environment.SetEnvironmentVariable("OEE_REPORTS_ROOT", Nothing)
            Assert.AreEqual(DialogResult.OK, form.DialogResult)
            ' Three boxes in order: the missing screen type, the deploy result, then a summary
            ' naming what was written.
            Assert.AreEqual(3, answers.Messages.Count, String.Join("|", answers.Messages))
            Assert.AreEqual("E' necessario selezionare un tipo di sinottico per proseguire!", answers.Messages(0))
            StringAssert.StartsWith("Deploy Report message: Deploy: 1 succeeded, 0 failed", answers.Messages(1))
            For Each name In {"OEE_B_2", "OEE_MachineList_OEE", "_SysVar_", "OEE_C.movscr", "OEE_CommonButtons.movscr"}
                StringAssert.Contains(name, answers.Messages(2))
            Next
        End Using
        StringAssert.Contains("Width=""1024""", File.ReadAllText(Path.Combine(dir, "RESOURCES", "OeeDemo", "OEE_A.movscr")))
        Assert.IsTrue(File.Exists(Path.Combine(dir, "published", "localhost", "ReportServer", "OEE_Performance", "ITA", "OEE_Detail.rdl")))
        ' The backup under OEE_Backup holds a PostgreSQL dump text, and RestoreDB.cmd restores it
        ' under the database's name.
        StringAssert.Contains("PostgreSQL database dump", File.ReadAllText(Path.Combine(dir, "OEE_Backup", OeeDatabase.Name & ".bak")))
        StringAssert.Contains("RESTORE DATABASE " & OeeDatabase.Name, File.ReadAllText(Path.Combine(dir, "OEE_Backup", "RestoreDB.cmd")))
    End Sub

    <Test>
    Public Sub Finish_WritesNothing_WithoutProjectFiles_WithoutMachines_OrWithoutAScreenType()
        ' Screen type 1 writes no screen. With the machine list cleared, neither loggers nor
        ' variables are written and both project files stay byte for byte the same.
        StartClass.projectSettings.tipoSinottico = 1
        Assert.IsEmpty(StartClass.CreaSinottico())
        StartClass.macchList.Clear()
        Dim before = File.ReadAllText(Path.Combine(dir, "OeeDemo.movdlrec")) & File.ReadAllText(Path.Combine(dir, "OeeDemo.movrealtimedb"))
        Assert.IsEmpty(StartClass.Crea_DataLogger())
        Assert.IsEmpty(StartClass.Crea_VariabiliMacchine())
        Assert.AreEqual(before, File.ReadAllText(Path.Combine(dir, "OeeDemo.movdlrec")) & File.ReadAllText(Path.Combine(dir, "OeeDemo.movrealtimedb")))
        Assert.IsEmpty(Directory.GetFiles(dir, "*.movscr", SearchOption.AllDirectories))

        ' With the project files deleted, both writers return empty lists. With SysVar.xml moved
        ' away, the SysVar step fails; Finally puts it back for the other tests.
        File.Delete(Path.Combine(dir, "OeeDemo.movdlrec"))
        File.Delete(Path.Combine(dir, "OeeDemo.movrtmembers"))
        Using answers As New Dialogs()
            Assert.IsEmpty(StartClass.Crea_DataLogger())
            Assert.IsEmpty(StartClass.Crea_VariabiliMacchine())
            Dim sysVar = Path.Combine(TestContext.CurrentContext.TestDirectory, "SysVar.xml")
            File.Move(sysVar, sysVar & ".away")
            Try
                Assert.IsFalse(StartClass.Crea_Variabile_SysVar())
            Finally
                File.Move(sysVar & ".away", sysVar)
            End Try
            Assert.IsNull(Doc(".movrealtimedb").SelectSingleNode("//Variable[Name='_SysVar_']"))
            ' A database that does not exist gives the error text and no RestoreDB.cmd. A server
            ' that is not local is refused before any backup.
            StartClass.projectSettings.dbName = "NoSuch_OEE"
            Assert.AreEqual("Il backup database ha restituito un errore", commonFunc.BackUP_DB())
            Assert.IsFalse(File.Exists(Path.Combine(dir, "OEE_Backup", "RestoreDB.cmd")))
            StartClass.projectSettings.dbServerInstance = "dbhost\OEE"
            Assert.AreEqual("Il server DB non è locale. Il backup del database non verrà eseguito", commonFunc.BackUP_DB())
            ' Three message boxes come up across these failing steps.
            Assert.AreEqual(3, answers.Messages.Count, String.Join("|", answers.Messages))
        End Using
    End Sub

End Class
