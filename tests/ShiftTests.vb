Imports WizardBaseTemplate

''' <summary>
''' The shift page's adapter (cTurni) on the restored OEE database.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ShiftTests

    Friend Shared Function Template(ByVal ParamArray shifts()() As String) As DataTable
        Dim tab As New DataTable
        tab.Columns.Add("Turno", GetType(String))
        tab.Columns.Add("Inizio", GetType(Date))
        tab.Columns.Add("Fine", GetType(Date))
        For Each s In shifts
            tab.Rows.Add(s(0), Date.Parse(s(1)), Date.Parse(s(2)))
        Next
        Return tab
    End Function

    <Test>
    Public Sub CreaTurni_Save_InsertsWeekOfShifts_ThenReactivatesIdenticalOnes()
        Dim turni As New cTurni
        Dim grid As New DataGridView With {.BindingContext = New BindingContext()}
        turni.PopulateGrid(grid, 9001)
        Dim table As DataTable = grid.DataSource

        turni.CreaTurni(Template({"NIGHT", "22:00", "06:00"}))
        turni.SaveChanges()
        Assert.AreEqual(7, table.Rows.Count)
        Dim night As DataRow = table.Rows(0)
        Assert.AreEqual(New Date(1900, 1, 1, 22, 0, 0), night("OraInizio"))
        Assert.AreEqual(New Date(1900, 1, 2, 6, 0, 0), night("OraFine"))
        Assert.AreEqual(480, night("DurationMin"))
        Assert.AreEqual(True, night("EndsNextDay"))
        Dim ids = table.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).OrderBy(Function(i) i).ToArray()

        ' The same template again: the old rows are set inactive, then the upsert finds each
        ' identical shift and reactivates it instead of inserting a copy.
        turni.CreaTurni(Template({"NIGHT", "22:00", "06:00"}))
        turni.SaveChanges()
        Assert.AreEqual(ids, table.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).OrderBy(Function(i) i).ToArray())
    End Sub

End Class
