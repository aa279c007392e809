Imports WizardBaseTemplate

''' <summary>
''' Tests run on a single-threaded apartment thread, as the WinForms controls they build expect.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WizardStartTests


    <Test>
    Public Sub Step1_AcceptsProjectFile_AndRefusesMissingOrForeignFile()
        Dim page As New ucStep1(Nothing, Nothing)
        Dim prj = Path.Combine(RepositoryRoot, "stubs", "scada-project", "OeeDemo.movprj")

        page.TextBox1.Text = prj
        ' A valid project path gives 0 and fills the shared StartClass.projectSettings with the
        ' project name and file.
        Assert.AreEqual(0, page.ExitAction())
        Assert.AreEqual("OeeDemo", StartClass.projectSettings.ProjectName)
        Assert.AreEqual(prj, StartClass.projectSettings.ProjectFileInfoObj.FullName)

        Using answers As New Dialogs()
            page.TextBox1.Text = Path.Combine(RepositoryRoot, "no-such-project.movprj")
            ' Each refused path gives 1, and the two refusals must show the missing-project
            ' message and then the encrypted-project message, in that order.
            Assert.AreEqual(1, page.ExitAction())
            page.TextBox1.Text = Path.Combine(RepositoryRoot, "tests", "Tests.vbproj")
            Assert.AreEqual(1, page.ExitAction())
            Assert.AreEqual({StartClass.c_progettoInesistente, StartClass.c_progettoCriptato}, answers.Messages.ToArray())
        End Using
        ' After a refusal the text box is reset to the select-project prompt.
        Assert.AreEqual(StartClass.c_selezProgetto, page.TextBox1.Text)
    End Sub

    <Test>
    Public Sub GetXmlMessage_TranslatesFromTheMessageFile_OrReturnsTheKey()
        ' xMsgOk is shared state, so it is saved and restored in Finally to leave other tests
        ' unaffected.
        Dim saved = StartClass.xMsgOk
        Try
            StartClass.xMsg.Load(Path.Combine(TestContext.CurrentContext.TestDirectory, "OeeMessages.xml"))
            StartClass.xMsgOk = True
            Assert.AreEqual("1", StartClass.GetXmlMessage("Lingua Soltario"))
            ' An unknown key comes back unchanged.
            Assert.AreEqual("no such key", StartClass.GetXmlMessage("no such key"))
            StartClass.xMsgOk = False
            ' With xMsgOk false the loaded file is ignored and the key itself is returned.
            Assert.AreEqual("Lingua Soltario", StartClass.GetXmlMessage("Lingua Soltario"))
        Finally
            StartClass.xMsgOk = saved
        End Try
    End Sub

End Class
