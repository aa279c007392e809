Imports System.Reflection
Imports Licensing
Imports SelviVio

''' <summary>
''' The licence tray utility (003) and the licence library's database side on the restored OEE
''' database. The SCADA licence stand-in always refuses, so every check ends in "no Movicon licence".
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LicenceRuntimeTests

    ''' <summary>
    ''' Polls the condition every 20 ms and pumps the message loop with DoEvents, so form timers and
    ''' handlers keep running on this STA thread. After 10 seconds it returns without failing, so a
    ''' condition that never came true surfaces as a failing assertion in the caller.
    ''' </summary>
    Private Shared Sub WaitUntil(ByVal done As Func(Of Boolean))
        Dim limit = Now.AddSeconds(10)
        Do Until done() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Starts the utility as without arguments, its setting pointing at the test database, with
    ''' its window shown, and waits for its first check.
    ''' </summary>
    Private Shared Function StartUtility() As fLicenzaRuntime
        ' The setting is assigned before the form is built and shown, so the check that the wait
        ' below waits for runs against the test database.
        SelviVio.My.MySettings.Default("ConnString") = OeeDatabase.OdbcConnection
        AppHost.StartAs(GetType(fLicenzaRuntime).Assembly)
        Dim f As New fLicenzaRuntime With {.WindowState = FormWindowState.Normal}
        f.Show()
        ' A demo-time text ending in "min." marks that the first check has finished; the tests
        ' read labels only after it.
        WaitUntil(Function() f.lblDemoTime.Text.EndsWith("min."))
        Return f
    End Function

    <OneTimeTearDown>
    Public Sub CloseLicenceConnection()
        ' Call is needed because a method of a New expression cannot start a statement on its own;
        ' this runs once, after every test of the fixture.
        Call New cLicenza().CloseConnection()
    End Sub

    <Test>
    Public Sub Check_ReadsLanguageAndCaptions_WritesRuntimeLicence_AndShowsNoMovicon()
        ' Empties the stored key R and sets LID to 2, so the check has to write a fresh key and
        ' read language 2, whose captions the asserts below expect; the ? parameters bind by
        ' position.
        OeeDatabase.Sql("update trk2.tRunTime set R = ?, LID = ?", "", 2)
        ' Starting this separate instance at 0 means a later value of 2 can only have come from
        ' the utility's check.
        Dim lic As New cLicenza With {.LanguageID = 0}
        ' Declared outside Try so Finally can tell whether StartUtility got as far as returning a
        ' form.
        Dim f As fLicenzaRuntime = Nothing
        Try
            f = StartUtility()
            Assert.AreEqual(2, lic.LanguageID)
            Assert.AreEqual("OEE Runtime Licence", f.Text)
            Assert.AreEqual("No SCADA runtime licence", f.lblNoMovicon.Text)
            Assert.IsTrue(f.lblNoMovicon.Visible)
            Assert.IsFalse(f.lblValida.Visible)
            Assert.IsFalse(f.cmdInfo.Enabled)
            ' The demo countdown has just started, so the full 120 minutes remain.
            Assert.AreEqual("Time left: 120 min.", f.lblDemoTime.Text)
            ' The check wrote a new key into R with the database key length.
            Assert.AreEqual(cLicenza.LUNGHEZZA_CHIAVE_LICENZA_DB, CStr(OeeDatabase.Sql("select R from trk2.tRunTime")).Length)
        Finally
            If f IsNot Nothing Then f.Dispose()
            ' Restores language 1, the one OeeDatabase sets for commonFunc, and clears LanguageID,
            ' so later tests see no captions of language 2.
            OeeDatabase.Sql("update trk2.tRunTime set LID = ?", 1)
            lic.LanguageID = 0
        End Try
    End Sub

    <Test>
    Public Sub DemoCountdown_Is120MinutesLessElapsedHoursAndMinutes()
        Dim f = StartUtility()
        Try
            ' Backdates the private start by 85.5 minutes, which is 1 h 25 min 30 s; the expected
            ' 35 is 120 - 60 - 25, so the leftover half minute does not count.
            GetType(fLicenzaRuntime).GetField("DemoModeStartTime", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, Now.AddMinutes(-85.5))
            ' Clearing the label lets the wait notice the next tick's text rather than the one
            ' left by the first check.
            f.lblDemoTime.Text = ""
            ' A 50 ms interval makes the next tick come well inside the 10-second wait.
            f.timerAggDBKEY.Interval = 50
            WaitUntil(Function() f.lblDemoTime.Text <> "")
            StringAssert.EndsWith(" 35 min.", f.lblDemoTime.Text)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub HardwareKeyButton_ShowsThisMachinesKey()
        Dim f = StartUtility()
        Dim key As String = Nothing
        ' The dialog is driven from a WinForms timer, whose Tick runs on this thread's message
        ' loop while the click is still in progress.
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of dlgHWKEY)().FirstOrDefault()
                                        ' Ticks before the dialog is showing just return and try
                                        ' again 100 ms later.
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        key = dlg.txtHWKEY.Text
                                        dlg.OK_Button.PerformClick()
                                    End Sub
            closer.Start()
            f.cmdGetHWKey.PerformClick()
        End Using
        ' If no dialog ever showed, key stays Nothing and the length check throws.
        f.Dispose()
        Assert.AreEqual(cLicenza.LUNGHEZZA_CHIAVE_HW, key.Length)
        ' A separate cLicenza produces the same text, so the key depends on the machine and not on
        ' the instance.
        Assert.AreEqual(New cLicenza().GetHardwareKEY(), key)
    End Sub

    <Test>
    Public Sub InstallDialog_RefusesWrongLengthAndBadChecksum_StaysOpen_AndAnnullaCloses()
        Dim f = StartUtility()
        ' A 10-character key that should fail the length rule, then a key of the full licence
        ' length that has the right length but should fail the checksum.
        Dim keys = {"ABCDEFGHIJ", New String("A"c, cLicenza.LUNGHEZZA_CHIAVE_LICENZA)}
        Dim seen As New List(Of String)
        Using driver As New Timer With {.Interval = 100}
            AddHandler driver.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of dlgLicenza)().FirstOrDefault()
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        ' Both keys have been tried; the dialog stayed open after
                                        ' each refusal, which is why the same tick can reach it
                                        ' again, and Cancel_Button now closes it.
                                        If seen.Count = keys.Length Then
                                            dlg.Cancel_Button.PerformClick()
                                            Return
                                        End If
                                        dlg.txtLicenseKEY.Text = keys(seen.Count)
                                        dlg.OK_Button.PerformClick()
                                        seen.Add(dlg.lblMessaggio.Text & "|" & dlg.txtLicenseKEY.Text)
                                    End Sub
            driver.Start()
            f.cmdSetLicense.PerformClick()
        End Using
        f.Dispose()
        ' Each refusal shows its message and empties txtLicenseKEY, hence nothing after "|".
        Assert.AreEqual({"Lunghezza chiave errata|", "Chiave non valida|"}, seen.ToArray())
        ' Neither key was installed, so S stays empty.
        Assert.AreEqual("", OeeDatabase.Sql("select S from trk2.tRunTime"))
    End Sub

    <Test>
    Public Sub InfoDialog_ShowsTheCheckedLicence_AndUnlimitedAndNoExpiryForMinusOne()
        Dim lic As New cLicenza With {.ConnectionString = OeeDatabase.OdbcConnection}
        ' The check fills this instance's fields, which dlgInfoLic displays through info.
        lic.CheckLicenseAlwaysWrite()
        ' No window manager runs on the test display, so nothing activates the dialog: raise its
        ' Activated as activating it would.
        Dim activate = Sub(dlg As Form) GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {EventArgs.Empty})
        Using dlg As New dlgInfoLic With {.info = lic}
            dlg.Show()
            activate(dlg)
            ' The checked licence is dated today, and its counts come back as zero-padded text.
            Assert.AreEqual({Today.ToString("yyyy"), Today.ToString("MM"), Today.ToString("dd"), "001", "99", "999"},
                            {dlg.txtAnno.Text, dlg.txtMese.Text, dlg.txtGiorno.Text, dlg.txtGGValidita.Text, dlg.txtNumOEE.Text, dlg.txtNumStati.Text})
            Assert.IsFalse(dlg.lblNoScadenza.Visible Or dlg.lblUnlimited.Visible)

            ' Only two of the three fields become -1, yet all three boxes are emptied, so the
            ' states box is cleared together with the OEE count.
            lic.GiorniValidita = "-1"
            lic.NumeroOEE = "-1"
            activate(dlg)
            Assert.IsTrue(dlg.lblNoScadenza.Visible And dlg.lblUnlimited.Visible)
            Assert.AreEqual({"", "", ""}, {dlg.txtGGValidita.Text, dlg.txtNumOEE.Text, dlg.txtNumStati.Text})
        End Using
    End Sub

    <Test>
    Public Sub ScriviLicenzaStatica_UpdatesTheRow_InsertsIntoAnEmptyTable_AndReportsAFailure()
        Dim lic As New cLicenza With {.ConnectionString = OeeDatabase.OdbcConnection}
        Dim mess As String = Nothing
        Try
            ' With the table empty, the check inserts exactly one row.
            OeeDatabase.Sql("delete from trk2.tRunTime")
            lic.CheckLicenseAlwaysWrite()
            Assert.AreEqual(1, OeeDatabase.Sql("select count(*) from trk2.tRunTime"))
            Assert.IsTrue(lic.ScriviLicenzaStatica("first text", "trk2", mess))
            ' Filtering on R <> '' shows that the row updated is the one the check wrote.
            Assert.AreEqual("first text", OeeDatabase.Sql("select S from trk2.tRunTime where R <> ?", ""))

            OeeDatabase.Sql("delete from trk2.tRunTime")
            ' With no row at all, ScriviLicenzaStatica inserts one itself.
            Assert.IsTrue(lic.ScriviLicenzaStatica("second text", "trk2", mess))
            Assert.AreEqual("second text", OeeDatabase.Sql("select S from trk2.tRunTime"))

            ' An unknown schema makes it return False and puts a message in mess.
            Assert.IsFalse(lic.ScriviLicenzaStatica("third text", "nosuchschema", mess))
            Assert.IsNotEmpty(mess)
        Finally
            ' Leaves a single row with empty S and R and LID 1, the state the other tests start
            ' from.
            OeeDatabase.Sql("delete from trk2.tRunTime")
            OeeDatabase.Sql("insert into trk2.tRunTime (S, R, LID) values (?, ?, ?)", "", "", 1)
        End Try
    End Sub

    <Test>
    Public Sub ParseNRGLicense_Gives1ForLength_2ForChecksum()
        Dim lic As New cLicenza
        ' A key of LUNGHEZZA_CHIAVE_LICENZA fails the length rule (1); a key of
        ' LUNGHEZZA_CHIAVE_LICENZA_NRG made of "A" has the right length but fails the checksum
        ' (2).
        Assert.AreEqual(1, lic.ParseNRGLicense(New String("A"c, cLicenza.LUNGHEZZA_CHIAVE_LICENZA)))
        Assert.AreEqual(2, lic.ParseNRGLicense(New String("A"c, cLicenza.LUNGHEZZA_CHIAVE_LICENZA_NRG)))
    End Sub

    <Test>
    Public Sub GetRuntimeLicense_RefusesEachBadParameter()
        ' The private method is reached by reflection; make builds a new instance per call and
        ' returns the method's error text.
        Dim method = GetType(cLicenza).GetMethod("GetRuntimeLicense", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim make = Function(gg As String, oee As String, stati As String, mac As String) _
            method.Invoke(New cLicenza With {.GiorniValidita = gg, .NumeroOEE = oee, .NumeroStati = stati, .MacAddr = mac}, Nothing)
        ' Each call breaks a single parameter, so the message names the first rule that fails: "x"
        ' and "0" are both refused for the days.
        Assert.AreEqual("Errore giorni validità licenza", make("x", "1", "1", "ABCD"))
        Assert.AreEqual("Errore giorni validità licenza", make("0", "1", "1", "ABCD"))
        Assert.AreEqual("Errore numero massimo OEE", make("1", "0", "1", "ABCD"))
        Assert.AreEqual("Errore numero massimo stati", make("1", "1", "x", "ABCD"))
        ' -1 for days, OEE and states is accepted, so only the empty hardware key is reported.
        Assert.AreEqual("Inserire la chiave hardware", make("-1", "-1", "-1", ""))
    End Sub

End Class
