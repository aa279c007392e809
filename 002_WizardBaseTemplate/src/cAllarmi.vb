' Loads the alarm configuration rows of one machine from trk2.tStatusLogCfg into a DataTable bound
' to a grid, lets the user edit or clone them, and writes added and edited rows back through an
' ODBC adapter. PopulateGrid must run first, because it creates the table and adapter that
' SaveChanges, RejectChanges, CloneRow and CheckExit use. The adapter's SELECT is filtered by the
' machine ID held in IDMac. A change of machine therefore drops both objects and rebuilds them,
' while a repeat call for the same machine only refills the kept table. Saved and CheckExit
' inspect row states to tell whether edits are still pending.
Imports System.Data.Odbc


Public Class cAllarmi
    Private sqladap As Odbc.OdbcDataAdapter
    Private tAllarmi As DataTable
    ''' <summary>
    ''' -1 means no machine is loaded yet, so a first call with any other ID takes the rebuild path.
    ''' </summary>
    Private IDMac As Integer = -1
    Public Sub PopulateGrid(ByVal DG As DataGridView, ByVal IDMacchina As Integer)

        If IDMacchina <> IDMac Then
            ' Set before ReadTable, because CreateALMAdapter puts IDMac into the SELECT's WHERE
            ' clause.
            IDMac = IDMacchina

            DG.DataSource = Nothing
            ' Mono would put the kept combo columns first on the new binding: the binding builds
            ' them all again in the SELECT's order, as on the first call.
            DG.Columns.Clear()

            If Not IsNothing(tAllarmi) Then
                tAllarmi.Dispose()
                tAllarmi = Nothing
            End If

            If Not IsNothing(sqladap) Then
                sqladap.Dispose()
                sqladap = Nothing
            End If

        End If


        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        ' This is null on the first call or after a machine change. Otherwise the kept adapter,
        ' still filtered by the same machine, refills the bound table in place and the grid keeps
        ' its binding.
        If IsNothing(sqladap) Then
            tAllarmi = ReadTable()
            TakeGridEditsAsOnNet(tAllarmi)
            DG.DataSource = tAllarmi
        Else
            tAllarmi.Rows.Clear()
            sqladap.Fill(tAllarmi)
        End If

        ' Constraints and defaults are set again after every load; CloneRow lifts and restores
        ' these Unique flags.
        tAllarmi.Columns("ID_Resource_Alarm").Unique = True
        tAllarmi.Columns("Descrizione").Unique = True

        ' Rows added in the grid carry the current machine and group 1 without the user entering
        ' them.
        tAllarmi.Columns("ID_Resource").DefaultValue = IDMacchina
        tAllarmi.Columns("IDGruppoAllarme").DefaultValue = 1

        tAllarmi.Columns("ID_Resource_Alarm").AllowDBNull = False
        tAllarmi.Columns("Descrizione").AllowDBNull = False
        tAllarmi.Columns("ValoreAllarme").AllowDBNull = False
        tAllarmi.Columns("IDGruppoAllarme").AllowDBNull = False

        DG.Refresh()

        DG.Columns(0).ReadOnly = True
        ' Bound columns follow the SELECT order (ID 0, ID_Resource 1, ID_Resource_Alarm 2,
        ' Descrizione 3, ValoreAllarme 4, IDGruppoAllarme 5). Each combo is inserted at the index
        ' of the text column it replaces, so the order is unchanged.
        DG.Columns.Remove("ID_Resource_Alarm")
        DG.Columns.Insert(2, commonFunc.CreateComboStatico("msgAllarme", commonFunc.NUM_ALLARMI, "ID_Resource_Alarm", GetType(Int32), True, 1))
        DG.Columns.Remove("ValoreAllarme")
        DG.Columns.Insert(4, commonFunc.CreateComboStatico("msgAllarmeA", 2, "ValoreAllarme", GetType(Byte), True, 0))
        DG.Columns.Remove("IDGruppoAllarme")
        DG.Columns.Insert(5, commonFunc.CreateDgCombo("trk2.tGruppiCausali", "Descrizione", "ID", "IDGruppoAllarme", False, commonFunc.Language_ID))
        DG.Columns(0).Visible = False
        DG.Columns("ID_Resource").Visible = False
        DG.Columns("ID_Resource_Alarm").Width = 150
        DG.Columns("Descrizione").Width = 290
        DG.Columns("ValoreAllarme").Width = 150
        DG.Columns("IDGruppoAllarme").Width = 150

    End Sub
    Public Sub SaveChanges()
        commonFunc.OpenConn()
        ' Sends added and modified rows through the Insert and Update commands. The refill then
        ' brings in the IDs the database gave new rows and leaves rows Unchanged, which Saved and
        ' CheckExit rely on.
        sqladap.Update(tAllarmi)
        tAllarmi.Rows.Clear()
        sqladap.Fill(tAllarmi)

    End Sub
    Public Sub RejectChanges()
        commonFunc.OpenConn()
        ' Edits are dropped by reloading from the database rather than by DataTable.RejectChanges.
        tAllarmi.Rows.Clear()
        sqladap.Fill(tAllarmi)
    End Sub
    Private Function ReadTable() As DataTable

        Dim myDS As New DataSet

        commonFunc.OpenConn()

        sqladap = CreateALMAdapter()
        sqladap.Fill(myDS)

        Return myDS.Tables(0)

    End Function

    Private Function CreateALMAdapter() As OdbcDataAdapter

        commonFunc.OpenConn()

        Dim Adapter As New OdbcDataAdapter

        ' IDMac is read when the adapter is built, so the adapter stays tied to that machine until
        ' PopulateGrid discards it.
        Dim cmd As New OdbcCommand("SELECT ID ,ID_Resource ,ID_Resource_Alarm ,Descrizione ,ValoreAllarme ,IDGruppoAllarme FROM trk2.tStatusLogCfg WHERE ID_Resource=" & IDMac & " ORDER BY ID_Resource_Alarm", commonFunc.odbcConn)
        Adapter.SelectCommand = cmd

        ' ID is left out of the INSERT, so the database assigns it; the refill after Update brings
        ' it back.
        cmd = New OdbcCommand("INSERT INTO trk2.tStatusLogCfg (ID_Resource ,ID_Resource_Alarm ,Descrizione ,ValoreAllarme ,IDGruppoAllarme) VALUES (?,?,?,?,?)", commonFunc.odbcConn)
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int, 1, "ID_Resource")
        cmd.Parameters.Add("@ID_Resource_Alarm", OdbcType.Int, 1, "ID_Resource_Alarm")
        cmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 128, "Descrizione")
        cmd.Parameters.Add("@ValoreAllarme", OdbcType.TinyInt, 1, "ValoreAllarme")
        cmd.Parameters.Add("@IDGruppoAllarme", OdbcType.Int, 1, "IDGruppoAllarme")
        Adapter.InsertCommand = cmd

        ' Rows are matched on ID alone, which is why ID is the last parameter.
        cmd = New OdbcCommand("UPDATE trk2.tStatusLogCfg SET ID_Resource = ? ,ID_Resource_Alarm = ? ,Descrizione = ? , ValoreAllarme = ? ,IDGruppoAllarme = ? WHERE ID=? ", commonFunc.odbcConn)
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int, 1, "ID_Resource")
        cmd.Parameters.Add("@ID_Resource_Alarm", OdbcType.Int, 1, "ID_Resource_Alarm")
        cmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 128, "Descrizione")
        cmd.Parameters.Add("@ValoreAllarme", OdbcType.TinyInt, 1, "ValoreAllarme")
        cmd.Parameters.Add("@IDGruppoAllarme", OdbcType.Int, 1, "IDGruppoAllarme")
        cmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        Adapter.UpdateCommand = cmd

        Return Adapter

    End Function
    Public Function CloneRow(ByVal DG As DataGridView) As Object

        Dim msgErr As String = ""
        If DG.SelectedRows.Count = 1 Then
            ' Lifted so that the exact copy added below can enter the table before its values are
            ' changed.
            tAllarmi.Columns("Descrizione").Unique = False
            tAllarmi.Columns("ID_Resource_Alarm").Unique = False


            ' The row the grid shows as selected, in any sort order.
            Dim DRSource As DataRow = CType(DG.SelectedRows(0).DataBoundItem, DataRowView).Row
            ' ItemArray copies every field, ID included; the INSERT ignores ID.
            Dim DR As DataRow = tAllarmi.Rows.Add(DRSource.ItemArray)
            DR("ID_Resource_Alarm") = DRSource.Item("ID_Resource_Alarm") + 1
            DR("Descrizione") = DRSource.Item("Descrizione") & "-2"

            ' Quotes are doubled for the filter expression. While the view shows more than the new
            ' row, another suffix is added: cloning "Pump" when "Pump-2" already exists ends with
            ' "Pump-2-2".
            tAllarmi.DefaultView.RowFilter = "Descrizione='" + Replace(Trim(DR("Descrizione")), "'", "''") + "'"
            Do While tAllarmi.DefaultView.Count > 1
                DR("Descrizione") = DR("Descrizione") & "-2"
                tAllarmi.DefaultView.RowFilter = "Descrizione='" + Replace(Trim(DR("Descrizione")), "'", "''") + "'"
            Loop

            ' The alarm number climbs past taken values in the same way: cloning alarm 5 when 6
            ' exists gives 7.
            tAllarmi.DefaultView.RowFilter = "ID_Resource_Alarm=" & DR("ID_Resource_Alarm")
            Do While tAllarmi.DefaultView.Count > 1
                DR("ID_Resource_Alarm") = DR("ID_Resource_Alarm") + 1
                tAllarmi.DefaultView.RowFilter = "ID_Resource_Alarm=" & DR("ID_Resource_Alarm")
            Loop
            tAllarmi.DefaultView.RowFilter = ""

            ' Restored once the new row matches no other row on either column.
            tAllarmi.Columns("Descrizione").Unique = True
            tAllarmi.Columns("ID_Resource_Alarm").Unique = True
        ElseIf DG.SelectedRows.Count = 0 Then
            msgErr = commonFunc.GetCaption("msgALMDupErr1")

        Else
            msgErr = commonFunc.GetCaption("msgALMDupErr2")

        End If

        Return msgErr
    End Function
    ''' <summary>
    ''' The checks run in order and the first failure wins: 1 means no alarms, 2 means pending
    ''' edits, and 3 means NumMacchine differs from the CountDistinct result over
    ''' trk2.vwWizAllarmiPerMacchina.
    ''' </summary>
    Public Function CheckExit(ByVal NumMacchine As Integer) As Integer

        If tAllarmi.Rows.Count < 1 Then
            Return 1
        End If

        For Each R1 As DataRow In tAllarmi.Rows
            If R1.RowState <> DataRowState.Unchanged Then
                Return 2         ' record modificati/aggiunti ma non salvati 
            End If
        Next

        If NumMacchine <> commonFunc.CountDistinct("trk2.vwWizAllarmiPerMacchina", "ID_Resource", "Attivo") Then
            Return 3
        End If
        Return 0

    End Function
    Public Function Saved() As Boolean

        ' Also returns True when no table has been loaded yet.
        If Not tAllarmi Is Nothing Then
            For Each R As DataRow In tAllarmi.Rows
                If R.RowState <> DataRowState.Unchanged Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

End Class
