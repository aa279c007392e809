Imports WizardBaseTemplate

''' <summary>
''' Wizard pages 4 to 10 on the restored OEE database, in the wizard's order: each page's
''' EnterAction, its grid's table, its Save button and its ExitAction, as the wizard joins them.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PageTests

    ''' <summary>
    ''' The form holding the current test's page; CloseHost disposes it, together with the page.
    ''' </summary>
    Private host As Form
    ''' <summary>Answers every message box of a test and records its text.</summary>
    Private answers As Dialogs
    ''' <summary>
    ''' Shared, because each page calls SetCaption through the delegate passed to its constructor;
    ''' it holds the last caption a page set.
    ''' </summary>
    Private Shared caption As String

    Private Shared Sub SetCaption(ByVal text As String)
        caption = text
    End Sub

    ''' <summary>Puts the page in a window, as the wizard's main panel does, and enters it.</summary>
    Private Function Enter(Of T As {UserControl, IWizardUserControl})(ByVal page As T) As T
        ' A new host for each test; the previous one was disposed in CloseHost.
        host = New Form With {.Size = New Drawing.Size(1100, 600)}
        page.Dock = DockStyle.Fill
        host.Controls.Add(page)
        ' The host is never shown, and setting a BindingContext raises BindingContextChanged down
        ' the control tree, which makes the page's grids and combos bind to their data sources.
        host.BindingContext = New BindingContext()
        ' Every page must enter with 0; the tests below assume it did.
        Assert.AreEqual(0, page.EnterAction())
        Return page
    End Function

    <SetUp>
    Public Sub StartAnswering()
        ' A new Dialogs for each test, so no message from an earlier test is recorded.
        answers = New Dialogs()
    End Sub

    ''' <summary>The next message boxes are answered with answer; their texts are recorded anew.</summary>
    Private Sub AnswerWith(ByVal answer As DialogResult)
        ' Clearing first lets each assertion see only the messages of the step it checks.
        answers.Messages.Clear()
        answers.Answer = answer
    End Sub

    ''' <summary>Clicks a button of the page (the page is not on screen).</summary>
    Private Shared Sub Click(ByVal button As Button)
        ' PerformClick raises Click only when the button can be selected, which needs it visible;
        ' OnClick raises it regardless.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    <TearDown>
    Public Sub CloseHost()
        answers.Dispose()
        ' host is Nothing in tests that never call Enter.
        If host IsNot Nothing Then host.Dispose()
    End Sub

    ''' <summary>The names of the columns a grid shows, in display order.</summary>
    Private Shared Function VisibleColumns(ByVal grid As DataGridView) As String()
        Return grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name).ToArray()
    End Function

    Private Shared Function AddRow(ByVal table As DataTable, ByVal ParamArray values() As Object) As DataRow
        Dim row As DataRow = table.NewRow()
        ' values alternates column name and value, for example ("Codice", "BOX", "Descrizione",
        ' "Scatole") sets two columns; an odd count indexes past the end.
        For i As Integer = 0 To values.Length - 1 Step 2
            row(CStr(values(i))) = values(i + 1)
        Next
        ' Rows.Add applies the table's constraints, so a duplicate key or a missing required value
        ' throws here and the row is not added.
        table.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Sorts the grid on the column sortBy, descending, as a click on its header does, and tells
    ''' whether the cell in column of the row then shown first can be edited.
    ''' </summary>
    Private Shared Function FirstSortedRowEditable(ByVal grid As DataGridView, ByVal sortBy As String, ByVal column As Integer) As Boolean
        ' Clearing the current cell first keeps the sort from acting on an open edit or on the
        ' current row.
        grid.CurrentCell = Nothing
        grid.Sort(grid.Columns(sortBy), ComponentModel.ListSortDirection.Descending)
        ' The check relies on the grid opening an edit when a cell becomes current; a read-only
        ' cell opens none, so the result is False for it.
        grid.CurrentCell = grid.Rows(0).Cells(column)
        FirstSortedRowEditable = grid.IsCurrentCellInEditMode
        ' Cancelling leaves the data as it was.
        grid.CancelEdit()
    End Function

    ''' <summary>
    ''' Order runs the pages in sequence, each on data the earlier ones saved: page 5 uses the unit
    ''' PZ, page 7 uses the recipes of page 6, and page 10 uses the machines of page 5.
    ''' </summary>
    <Test, Order(4)>
    Public Sub Page4_Units_AddSaveEdit_WithExitCodesAndRules()
        Dim page = Enter(New ucStep4_UDM(AddressOf SetCaption))
        Assert.AreEqual(GetCaption("ucStep4_UDM"), caption)
        Dim units As DataTable = page.dgUDM.DataSource
        ' The restored database holds 5 units.
        Assert.AreEqual(5, units.Rows.Count)

        AddRow(units, "Codice", "BOX", "Descrizione", "Scatole")
        AddRow(units, "Codice", "CT", "Descrizione", "Cartoni")
        ' A second BOX breaks the unique Codice, and XX lacks Descrizione; neither row is added,
        ' so after saving the table has 5 + 2 = 7 rows.
        Assert.Throws(Of ConstraintException)(Sub() AddRow(units, "Codice", "BOX", "Descrizione", "Altro"))
        Assert.Throws(Of NoNullAllowedException)(Sub() AddRow(units, "Codice", "XX"))
        AnswerWith(DialogResult.OK)
        ' Unsaved rows make ExitAction return 2, and the message is answered OK.
        Assert.AreEqual(2, page.ExitAction())
        Assert.AreEqual({GetCaption("msgUDMExitErr2")}, answers.Messages.ToArray())

        Click(page.cmdSaveUDM)
        Assert.AreEqual(0, page.ExitAction())
        Dim box As DataRow = units.Select("Codice = 'BOX'")(0)
        ' ID is read after the first save, once BOX has a database row.
        Dim boxId As Integer = box("ID")
        box("Descrizione") = "Scatole grandi"
        Click(page.cmdSaveUDM)
        Assert.AreEqual("Scatole grandi", OeeDatabase.Sql("select Descrizione from trk2.tUDM where ID = ?", boxId))
        Assert.AreEqual(7, units.Rows.Count)
        Assert.AreEqual(units.Rows.Count, page.dgUDM.Rows.Count)
        ' A unit added after a sort still gets its code.
        AddRow(units, "Codice", "ZZ", "Descrizione", "Zeta")
        ' Sorted on Codice descending, ZZ shows first, so the editable check runs on the new,
        ' unsaved row.
        Assert.IsTrue(FirstSortedRowEditable(page.dgUDM, "Codice", 1))
    End Sub

    <Test, Order(5)>
    Public Sub Page5_Machines_SavedAndNextFillsMachineList()
        Dim page = Enter(New ucStep5_MACC(AddressOf SetCaption))
        Dim machines As DataTable = page.dgMAC.DataSource
        Dim unitCombo As DataGridViewComboBoxColumn = page.dgMAC.Columns("ID_UDM_Base")
        Dim unitItems As DataTable = unitCombo.DataSource
        ' A unit item is shown as its code, " - " and the msgAttivo caption; PZ appears exactly
        ' once.
        Assert.AreEqual(1, unitItems.Select("Codice = 'PZ - " & GetCaption("msgAttivo") & "'").Length)
        Dim pz As Integer = OeeDatabase.Sql("select ID from trk2.tUDM where Codice = 'PZ'")

        ' IDLogicaConteggio 1 and 3 map to the enLogicaConteggio members asserted below.
        AddRow(machines, "Codice", "Press #1", "Descrizione", "Pressa 1", "IDLogicaConteggio", 1, "ID_UDM_Base", pz, "ID_UDM_In", pz, "ID_UDM_Out", pz)
        AddRow(machines, "Codice", "Line-2", "Descrizione", "Linea 2", "IDLogicaConteggio", 3, "ID_UDM_Base", pz, "ID_UDM_In", pz, "ID_UDM_Out", pz)
        AnswerWith(DialogResult.OK)
        Assert.AreEqual(2, page.ExitAction())
        Assert.AreEqual({GetCaption("msgMACExitErr2")}, answers.Messages.ToArray())
        Click(page.cmdSalvaMAC)
        Assert.AreEqual(0, page.ExitAction())

        ' macchList is filled by the ExitAction that returned 0.
        Dim press = StartClass.macchList.Single(Function(m) m.Nome = "Press #1")
        ' Example of the validated name: "Press #1" becomes "Press_1".
        Assert.AreEqual("Press_1", press.NomeValidato)
        Assert.AreEqual(enLogicaConteggio.lcLordiBuoni, press.LogicaConteggio)
        Assert.AreEqual(OeeDatabase.Sql("select ID from dbo.tPrRisorsa where Codice = 'Press #1'"), press.ID)
        Assert.AreEqual(enLogicaConteggio.lcBuoniScarto, StartClass.macchList.Single(Function(m) m.Nome = "Line-2").LogicaConteggio)

        ' Through the grid, on the first row: an emptied description is refused and not saved; the
        ' next edit counts as unsaved and is saved.
        Assert.AreEqual("Line-2", Trim(machines.Rows(0)("Codice")))
        AnswerWith(DialogResult.OK)
        ' Leaving the emptied Descrizione for Codice raises the validation, answered OK.
        TypeInto(page.dgMAC, 0, "Descrizione", "", "Codice")
        Assert.AreEqual({GetCaption("msgErrCampiVuoti")}, answers.Messages.ToArray())
        Click(page.cmdSalvaMAC)
        ' The save after the refusal still writes the old description.
        Assert.AreEqual("Linea 2", OeeDatabase.Sql("select Descrizione from dbo.tPrRisorsa where Codice = 'Line-2'"))
        TypeInto(page.dgMAC, 0, "Descrizione", "Linea due", "Codice")
        Assert.AreEqual(2, page.ExitAction())
        Click(page.cmdSalvaMAC)
        Assert.AreEqual("Linea due", OeeDatabase.Sql("select Descrizione from dbo.tPrRisorsa where Codice = 'Line-2'"))
        TypeInto(page.dgMAC, 1, "Descrizione", "Pressa 1", "Codice")
        ' After this typing the page still reports no unsaved change.
        Assert.AreEqual(0, page.ExitAction())
        AddRow(machines, "Codice", "ZZ", "Descrizione", "Zeta", "IDLogicaConteggio", 1, "ID_UDM_Base", pz, "ID_UDM_In", pz, "ID_UDM_Out", pz)
        Assert.IsTrue(FirstSortedRowEditable(page.dgMAC, "Codice", 1))
    End Sub

    <Test, Order(6)>
    Public Sub Page6_Recipes_SaveAndCopy()
        Dim page = Enter(New ucStep6_RIC(AddressOf SetCaption))
        Dim recipes As DataTable = page.dgRicette.DataSource
        ' The row is saved first, so the edit below changes a stored recipe.
        AddRow(recipes, "Codice", "R1", "Descrizione", "Ricetta", "fattoreMoltIn", 1, "fattoreMoltOut", 1)
        Click(page.cmdSalvaRIC)
        TypeInto(page.dgRicette, 0, "Descrizione", "Ricetta 1", "Codice")
        Click(page.cmdSalvaRIC)
        Assert.AreEqual("Ricetta 1", OeeDatabase.Sql("select Descrizione from trk2.tRicette where Codice = 'R1'"))

        page.dgRicette.ClearSelection()
        ' The grid row is found by the table's row index, which matches only while the grid is
        ' unsorted.
        page.dgRicette.Rows(recipes.Rows.IndexOf(recipes.Select("Codice = 'R1'")(0))).Selected = True
        ' The copy gets "-2" appended to code and description: R1 becomes R1-2, "Ricetta 1"
        ' becomes "Ricetta 1-2".
        Click(page.cmdDuplicaRIC)
        Dim copy As DataRow = recipes.Select("Descrizione = 'Ricetta 1-2'").Single()
        Assert.AreEqual("R1-2", Trim(copy("Codice")))
        Click(page.cmdSalvaRIC)
        Assert.AreEqual(0, page.ExitAction())
        ' The original and the copy.
        Assert.AreEqual(2, OeeDatabase.Sql("select count(*) from trk2.tRicette where Descrizione like 'Ricetta 1%'"))

        ' After a sort, Duplica copies the row shown selected, and the copy's code can be edited.
        page.dgRicette.Sort(page.dgRicette.Columns("Codice"), ComponentModel.ListSortDirection.Descending)
        page.dgRicette.ClearSelection()
        page.dgRicette.Rows(0).Selected = True
        Click(page.cmdDuplicaRIC)
        ' The copy's code is the code of the row shown first, R1-2, plus "-2".
        Assert.AreEqual(1, recipes.Select("Codice = 'R1-2-2'").Length)
        Assert.IsTrue(FirstSortedRowEditable(page.dgRicette, "Codice", 1))
    End Sub

    <Test, Order(7)>
    Public Sub Page7_RecipeLinks_PerMachine_UntilEveryMachineHasOne()
        Dim page = Enter(New ucStep7_REL(AddressOf SetCaption))
        ' The recipe R1 saved by page 6.
        Dim recipe As Integer = OeeDatabase.Sql("select ID from trk2.tRicette where Codice = 'R1'")
        AnswerWith(DialogResult.OK)
        ' Selecting a machine gives dgRelMac a new DataSource, so links is read again for each
        ' machine.
        For Each machine As DataRowView In page.cmbMacc.Items
            page.cmbMacc.SelectedItem = machine
            Dim links As DataTable = page.dgRelMac.DataSource
            AddRow(links, "IDRicetta", recipe, "CodiceRicetta", "R1", "IdealRunRate", 60)
            Assert.AreEqual(2, page.ExitAction())
            Click(page.cmdSalvaRel)
            ' After saving the first machine's link, ExitAction returns 3 while another machine
            ' still has none; the three expected messages hold for two machines in cmbMacc.
            If machine Is page.cmbMacc.Items(0) Then Assert.AreEqual(3, page.ExitAction())
        Next
        Assert.AreEqual({"msgRELExitErr2", "msgRELExitErr3", "msgRELExitErr2"}.Select(Function(k) GetCaption(k)).ToArray(), answers.Messages.ToArray())
        Assert.AreEqual(0, page.ExitAction())
        ' The DataSource is still the last machine's table.
        AddRow(page.dgRelMac.DataSource, "IDRicetta", OeeDatabase.Sql("select ID from trk2.tRicette where Codice = 'R1-2'"), "CodiceRicetta", "R1-2", "IdealRunRate", 60)
        Assert.IsTrue(FirstSortedRowEditable(page.dgRelMac, "CodiceRicetta", 3))
    End Sub

    <Test, Order(8)>
    Public Sub Page8_Alarms_DuplicateNumbering_AndExitQuestions()
        Dim page = Enter(New ucStep8_ALM(AddressOf SetCaption))
        ' With the question answered No, ExitAction returns 1.
        AnswerWith(DialogResult.No)
        Assert.AreEqual(1, page.ExitAction())
        ' Moving away and back makes the selection change reload the grid for machine 0.
        page.cmbAllarmiMacc.SelectedIndex = 1
        page.cmbAllarmiMacc.SelectedIndex = 0
        Assert.AreEqual({"ID_Resource_Alarm", "Descrizione", "ValoreAllarme", "IDGruppoAllarme"}, VisibleColumns(page.dgAllarmi))
        Dim alarms As DataTable = page.dgAllarmi.DataSource
        AddRow(alarms, "ID_Resource_Alarm", 0, "Descrizione", "Pump", "ValoreAllarme", CByte(1))
        AddRow(alarms, "ID_Resource_Alarm", 1, "Descrizione", "Pump-2", "ValoreAllarme", CByte(1))
        Click(page.cmdSalvaAllarmi)

        ' The combo cells show their items' texts; a group chosen in the editing combo is saved.
        Dim pump As DataGridViewRow = page.dgAllarmi.Rows(0)
        ' The stored value 0 is displayed as msgAllarme followed by 1.
        Assert.AreEqual(GetCaption("msgAllarme") & " 1", pump.Cells("ID_Resource_Alarm").FormattedValue)
        Assert.AreEqual("Guasti", pump.Cells("IDGruppoAllarme").FormattedValue)
        page.dgAllarmi.CurrentCell = pump.Cells("IDGruppoAllarme")
        page.dgAllarmi.BeginEdit(True)
        Dim groups As ComboBox = page.dgAllarmi.EditingControl
        Assert.AreEqual("Guasti", groups.Text)
        groups.SelectedIndex = groups.FindStringExact("Mancanza materiale")
        ' Moving the current cell commits the combo choice before saving.
        page.dgAllarmi.CurrentCell = pump.Cells("ID_Resource_Alarm")
        Click(page.cmdSalvaAllarmi)
        ' "Mancanza materiale" is stored as group 3.
        Assert.AreEqual(3, OeeDatabase.Sql("select IDGruppoAllarme from trk2.tStatusLogCfg where Descrizione = 'Pump'"))

        ' Sorted by description, descending: the row shown first, Pump-2 of group 1, is copied.
        page.dgAllarmi.Sort(page.dgAllarmi.Columns("Descrizione"), ComponentModel.ListSortDirection.Descending)
        page.dgAllarmi.ClearSelection()
        page.dgAllarmi.Rows(0).Selected = True
        Click(page.cmdDuplicaAllarme)
        ' The copy is appended as table row 2 and takes ID_Resource_Alarm 2, the next after 0 and
        ' 1, while the two original rows keep theirs.
        Dim copy As DataRow = alarms.Rows(2)
        Assert.AreEqual({"Pump-2-2", 2, 1}, {copy("Descrizione"), copy("ID_Resource_Alarm"), copy("IDGruppoAllarme")})
        Assert.AreEqual({0, 1}, {alarms.Rows(0)("ID_Resource_Alarm"), alarms.Rows(1)("ID_Resource_Alarm")})
        Assert.IsTrue(FirstSortedRowEditable(page.dgAllarmi, "Descrizione", 2))

        AnswerWith(DialogResult.OK)
        ' The unsaved copy makes ExitAction return 2.
        Assert.AreEqual(2, page.ExitAction())
        Click(page.cmdSalvaAllarmi)
        AnswerWith(DialogResult.No)
        ' After saving, answering No gives 3 with msgALMExitErr3; answering Yes gives 0.
        Assert.AreEqual(3, page.ExitAction())
        Assert.AreEqual(GetCaption("msgALMExitErr3"), answers.Messages.Single())
        AnswerWith(DialogResult.Yes)
        Assert.AreEqual(0, page.ExitAction())
        ' Pump, Pump-2 and the copy are stored for the selected machine.
        Assert.AreEqual(3, OeeDatabase.Sql("select count(*) from trk2.tStatusLogCfg where ID_Resource = ?", CInt(page.cmbAllarmiMacc.SelectedValue)))
    End Sub

    <Test, Order(9)>
    Public Sub Page9_Shifts_CreateCopyAndExit()
        Dim page = Enter(New ucStep9_TURNI(AddressOf SetCaption))
        ' Machine IDs are taken before any selection, in combo order.
        Dim machines = page.cmbTurniMacc.Items.Cast(Of DataRowView)().Select(Function(r) CInt(r("ID"))).ToArray()
        page.cmbTurniMacc.SelectedIndex = 0
        Dim shifts As DataTable = page.dgTurni.DataSource
        ' The page's private cTurni is taken by reflection so shifts can be created without the
        ' dialog.
        Dim turni = CType(GetType(ucStep9_TURNI).GetField("_TURNI", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(page), cTurni)

        ' Start and end both 06:00 make one shift of a whole day: 1440 minutes, ending the next
        ' day.
        turni.CreaTurni(ShiftTests.Template({"1", "06:00", "06:00"}))
        Dim day As DataRow = shifts.Rows(0)
        Assert.AreEqual(1440, day("DurationMin"))
        Assert.AreEqual(True, day("EndsNextDay"))
        AnswerWith(DialogResult.OK)
        Assert.AreEqual(2, page.ExitAction())
        Click(page.cmdSalvaTurni)
        AnswerWith(DialogResult.OK)
        ' Even after saving, the answered message makes ExitAction return 3.
        Assert.AreEqual(3, page.ExitAction())

        ' Copies the shifts to the second machine; the count checked below shows the copy is
        ' stored without a save click.
        turni.CopiaSuMacchina(machines(1))
        page.cmbTurniMacc.SelectedIndex = 1
        Assert.AreEqual(7, page.dgTurni.Rows.Count)
        ' A click on a cell after choosing the machine changes nothing.
        page.dgTurni.CurrentCell = page.dgTurni.Rows(1).Cells("OraFine")
        Assert.AreEqual(0, page.ExitAction())
        Assert.AreEqual(7, OeeDatabase.Sql("select count(*) from trk2.tTrkShift where Attivo = 1 and ID_Resource = ?", machines(1)))

        ' Through the grid: a start equal to the end makes a shift of a whole day; a text that is no
        ' time gets the page's message; a start of 07:00 with the end 06:00 makes a shift of 23 hours
        ' to the next day, and is saved.
        Dim monday As DataRow = CType(page.dgTurni.DataSource, DataTable).Rows(0)
        TypeInto(page.dgTurni, 0, "OraInizio", "06:00", "OraFine")
        Assert.AreEqual(1440, monday("DurationMin"))
        AnswerWith(DialogResult.OK)
        TypeInto(page.dgTurni, 0, "OraInizio", "abc", "OraFine")
        Assert.AreEqual({GetCaption("msgFormatoOra")}, answers.Messages.ToArray())
        ' Start 07:00 with end 06:00: from 07:00 to 06:00 the next day is 23 × 60 = 1380 minutes.
        TypeInto(page.dgTurni, 0, "OraInizio", "07:00", "OraFine")
        Assert.AreEqual({7, 0, 1380}, {CInt(monday("HHStart")), CInt(monday("MMStart")), CInt(monday("DurationMin"))})
        Assert.AreEqual(True, monday("EndsNextDay"))
        Dim id As Integer = monday("ID")
        Click(page.cmdSalvaTurni)
        ' The saved start hour is the new 7.
        Assert.AreEqual(7, OeeDatabase.Sql("select HHStart from trk2.tTrkShift where ID = ?", id))
    End Sub

    <Test, Order(10)>
    Public Sub Page9_GuidedCreation_StartsTypedIntoTheDialog_FillTheWeek()
        Dim page = Enter(New ucStep9_TURNI(AddressOf SetCaption))
        page.cmbTurniMacc.SelectedIndex = 0
        Dim shifts As DataTable = page.dgTurni.DataSource
        Dim fineHidden, okBeforeLast, okAfterLast As Boolean
        Dim template As DataTable = Nothing
        Dim typed As New List(Of String)
        ' Every message box of this test is answered Yes.
        AnswerWith(DialogResult.Yes)
        Using driver As New Timer With {.Interval = 100}
            AddHandler driver.Tick, Sub()
                                        Dim dlg = Application.OpenForms.OfType(Of dlgCreazioneTurni)().FirstOrDefault()
                                        If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                        ' Stopping at the first visible dialog makes the body run
                                        ' once, inside the dialog's modal loop.
                                        driver.Stop()
                                        ' Index 1 makes two shifts, the two rows the template has
                                        ' below.
                                        dlg.cmbNumTurni.SelectedIndex = 1
                                        Dim grid = dlg.dgNumTurni
                                        fineHidden = Not grid.Columns("Fine").Visible
                                        TypeInto(grid, 0, "Inizio", "06:00", "Turno")
                                        ' OK stays disabled until every start has been typed.
                                        okBeforeLast = dlg.OK_Button.Enabled
                                        ' "abc" is no time, 05:00 comes before the first start
                                        ' 06:00, and 14:00 is accepted without a message.
                                        For Each start In {"abc", "05:00", "14:00"}
                                            TypeInto(grid, 1, "Inizio", start, "Turno")
                                            typed.Add(start & ":" & String.Join("", answers.Messages))
                                            answers.Messages.Clear()
                                        Next
                                        okAfterLast = dlg.OK_Button.Enabled
                                        ' Moving the first start to 15:00 puts it after the second
                                        ' start 14:00 and is refused; CancelEdit drops it.
                                        TypeInto(grid, 0, "Inizio", "15:00", "Turno")
                                        typed.Add("15:00:" & String.Join("", answers.Messages))
                                        grid.CancelEdit()
                                        template = dlg.TabellaBase
                                        dlg.OK_Button.PerformClick()
                                    End Sub
            driver.Start()
            Click(page.cmdCreaTurni)
        End Using
        Assert.IsTrue(fineHidden)
        Assert.AreEqual({"abc:" & GetCaption("msgCreaTurniFormato"), "05:00:" & GetCaption("msgCreaTurniOrdine2"), "14:00:", "15:00:" & GetCaption("msgCreaTurniOrdine2")}, typed.ToArray())
        Assert.IsFalse(okBeforeLast)
        Assert.IsTrue(okAfterLast)
        ' Each shift ends where the next starts, and the last ends at the first start: 06:00–14:00
        ' and 14:00–06:00.
        Assert.AreEqual({"14:00", "06:00"}, template.Rows.Cast(Of DataRow).Select(Function(r) CDate(r("Fine")).ToString("HH:mm")).ToArray())
        Dim week = shifts.Select()
        ' 06:00–14:00 is 480 minutes and 14:00–06:00 is 960; two shifts on each of 7 days give the
        ' 14 rows.
        Assert.AreEqual({480, 960}, week.Select(Function(r) CInt(r("DurationMin"))).Distinct().OrderBy(Function(m) m).ToArray())
        Assert.AreEqual(14, week.Length)
        Assert.AreEqual(week.Length, page.dgTurni.Rows.Count)
        Assert.IsTrue(FirstSortedRowEditable(page.dgTurni, "ShiftCode", 2))
    End Sub

    <Test>
    Public Sub Captions_WhenTheirQueryFails_LeaveThePageAsItIs()
        ' With language -1 the caption query fails; Finally restores 1, the value OeeDatabase
        ' sets.
        commonFunc.Language_ID = -1
        Try
            Assert.IsNull(commonFunc.SetCaptions(New ucStep4_UDM(AddressOf SetCaption)))
            Assert.Contains("Can not open connection ! ", answers.Messages)
        Finally
            commonFunc.Language_ID = 1
        End Try
    End Sub

    ''' <summary>Types text into a cell of a grid and moves on to the row's cell leaveTo, as Tab does.</summary>
    Private Shared Sub TypeInto(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As String, ByVal text As String, ByVal leaveTo As String)
        ' BeginEdit needs an editable cell; on a read-only cell EditingControl is Nothing and
        ' setting its text throws.
        grid.CurrentCell = grid.Rows(row).Cells(column)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        ' Moving the current cell away commits the edit and runs the grid's validation, as Tab
        ' would.
        grid.CurrentCell = grid.Rows(row).Cells(leaveTo)
    End Sub

    <Test, Order(11)>
    Public Sub Page10_IO_RequiredFieldsFollowCountingLogic_AndExitNamesTheMachine()
        Dim project = Path.Combine(Path.GetTempPath(), "PageTests")
        ' Overwriting lets a rerun replace the copy left by an earlier run.
        My.Computer.FileSystem.CopyDirectory(Path.Combine(RepositoryRoot, "stubs", "scada-project"), project, True)
        StartClass.projectSettings.ProjectFileInfoObj = New FileInfo(Path.Combine(project, "OeeDemo.movprj"))
        StartClass.projectSettings.ProjectName = "OeeDemo"
        ' The first tag is empty, so index 1 of a tag combo is Press1_PiecesTotal.
        StartClass.tagList = New List(Of String) From {"", "Press1_PiecesTotal", "Press1_PiecesGood"}
        Dim page = Enter(New ucStep10_IO(AddressOf SetCaption))
        For i As Integer = 0 To page.cmbIOMacc.Items.Count - 1
            page.cmbIOMacc.SelectedIndex = i
            Assert.AreEqual({"NomeCampoVisualizzato", "Obbligatorio", "TagMovicon"}, VisibleColumns(page.dgIO))
            Dim machine As DataRowView = page.cmbIOMacc.Items(i)
            Dim logic = StartClass.macchList.Single(Function(m) m.ID = CInt(machine("ID"))).LogicaConteggio
            Dim fields As DataTable = page.dgIO.DataSource
            Dim required = fields.Select("Obbligatorio = 1").Select(Function(r) CStr(r("NomeCampo"))).OrderBy(Function(n) n).ToArray()
            ' The required fields follow the machine's counting logic: PzOK and PzTot for
            ' lcLordiBuoni, PzOK and PzSC otherwise.
            Assert.AreEqual(If(logic = enLogicaConteggio.lcLordiBuoni, {"PzOK", "PzTot"}, {"PzOK", "PzSC"}), required)
        Next

        ' Back to the first machine with no click in the grid between.
        page.cmbIOMacc.SelectedIndex = 0
        ' A tag cell's editing combo starts on the cell's own tag: passing through a cell keeps it.
        Dim grid As DataGridView = page.dgIO
        grid.CurrentCell = grid.Rows(0).Cells("TagMovicon")
        grid.BeginEdit(True)
        ' Index 1 chooses Press1_PiecesTotal for row 0.
        CType(grid.EditingControl, ComboBox).SelectedIndex = 1
        grid.CurrentCell = grid.Rows(1).Cells("TagMovicon")
        grid.CurrentCell = grid.Rows(1).Cells("NomeCampoVisualizzato")
        Dim shown As DataTable = grid.DataSource
        ' Row 0 kept the chosen tag, and row 1, only passed through, stayed empty.
        Assert.AreEqual({"Press1_PiecesTotal", ""}, {shown.Rows(0)("TagMovicon").ToString(), shown.Rows(1)("TagMovicon").ToString()})

        AnswerWith(DialogResult.OK)
        ' An unmapped required field makes ExitAction return 2, with a message ending in the first
        ' machine's description.
        Assert.AreEqual(2, page.ExitAction())
        StringAssert.EndsWith(CStr(CType(page.cmbIOMacc.Items(0), DataRowView)("Descrizione")), answers.Messages.Single())
        For i As Integer = 0 To page.cmbIOMacc.Items.Count - 1
            ' IOTable is indexed like the combo; giving every required field a tag lets ExitAction
            ' return 0.
            For Each row As DataRow In StartClass.IOTable(i).Select("Obbligatorio = 1")
                row("TagMovicon") = "Press1_PiecesTotal"
            Next
        Next
        Assert.AreEqual(0, page.ExitAction())

        ' Entered again on the first machine, the grid shows the new table that Finish reads; Carica
        ' after a machine is added sizes the tables to the new list.
        page.cmbIOMacc.SelectedIndex = 0
        Assert.AreEqual(0, page.EnterAction())
        ' AreSame checks that the grid shows the very table in IOTable, not a copy of it.
        Assert.AreSame(StartClass.IOTable(0), grid.DataSource)
        ' The machine ZZ is inserted straight into the database, so only Carica can bring it into
        ' the combo and the tables.
        OeeDatabase.Sql("insert into dbo.tPrRisorsa (Codice, Descrizione, IDLogicaConteggio, ID_UDM_Base, ID_UDM_In, ID_UDM_Out, Attiva) select 'ZZ', 'Zeta', 1, ID, ID, ID, 1 from trk2.tUDM where Codice = 'PZ'")
        Try
            Click(page.cmdIOCarica)
            page.cmbIOMacc.SelectedIndex = page.cmbIOMacc.Items.Count - 1
            Assert.AreSame(StartClass.IOTable(page.cmbIOMacc.SelectedIndex), grid.DataSource)
        Finally
            ' Removing ZZ again keeps it from the other tests.
            OeeDatabase.Sql("delete from dbo.tPrRisorsa where Codice = 'ZZ'")
        End Try
    End Sub

End Class
