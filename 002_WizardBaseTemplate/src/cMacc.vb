' Loads the tPrRisorsa rows into a table bound to a grid, lets the user edit them there, and
' writes inserts and updates back through one ODBC adapter. PopulateGrid must run first, because
' it creates the adapter and table that SaveChanges, RejectChanges and CheckExit all use. Later
' calls refill that same table. SaveChanges and RejectChanges both finish by clearing the table
' and reading it again from the database. CheckExit refuses to continue while the table is empty
' or has pending changes; otherwise it fills the shared macchList from the active rows.
Imports System.Data.Odbc

Public Class cMACC
    ''' <summary>
    ''' Created once by ReadTable, so its being Nothing is how PopulateGrid tells a first load from
    ''' a reload.
    ''' </summary>
    Private sqladap As OdbcDataAdapter
    ''' <summary>
    ''' The grid stays bound to this one table, so reloads refill it in place rather than rebinding.
    ''' </summary>
    Private tMACC As DataTable


    Sub New()
    End Sub

    ''' <summary>
    ''' Legge i dati e li passa alla griglia
    ''' </summary>
    Public Sub PopulateGrid(ByVal DG As DataGridView)
        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        'leggo la tabella se non è gia' esistente
        If IsNothing(sqladap) Then
            ' First load: the Mono handlers are attached before the grid is bound, so every edit
            ' from the grid passes through them.
            tMACC = ReadTable()
            TakeGridEditsAsOnNet(tMACC)
            DG.DataSource = tMACC
        Else
            ' Clearing first stops Fill from adding the database rows beside the ones already
            ' held, and the grid's DataSource stays untouched.
            tMACC.Rows.Clear()
            sqladap.Fill(tMACC)
        End If
        'setto Unique su Codice
        tMACC.Columns("Codice").Unique = True
        'setto not null
        tMACC.Columns("Codice").AllowDBNull = False
        ' These constraints are set again on every call. An empty cell in these columns is
        ' refused, which on Mono relies on EmptyCellToNull turning "" into DBNull.
        tMACC.Columns("Descrizione").AllowDBNull = False
        tMACC.Columns("IDLogicaConteggio").AllowDBNull = False
        tMACC.Columns("ID_UDM_Base").AllowDBNull = False
        tMACC.Columns("ID_UDM_In").AllowDBNull = False
        tMACC.Columns("ID_UDM_Out").AllowDBNull = False

        ' A row added from the grid starts with Attiva set, since the text is converted to the
        ' column's type.
        tMACC.Columns("Attiva").DefaultValue = "True"

        DG.Refresh()
        'sistemo la colonna chiave 
        DG.Columns("ID").ReadOnly = True

        'modifico le colonne relative alle combo
        DG.Columns.Remove("ID_UDM_Base")
        ' Each bound column is removed and a lookup combo is inserted at the index it had in the
        ' SELECT (ID 0 … Attiva 7), so the column order is unchanged. The combo shows the unit
        ' code with its active or inactive label and stores the ID.
        DG.Columns.Insert(4, CreateDgCombo("trk2.tUDM", "Codice", "ID", "ID_UDM_Base"))
        DG.Columns.Remove("ID_UDM_In")
        DG.Columns.Insert(5, CreateDgCombo("trk2.tUDM", "Codice", "ID", "ID_UDM_In"))
        DG.Columns.Remove("ID_UDM_Out")
        DG.Columns.Insert(6, CreateDgCombo("trk2.tUDM", "Codice", "ID", "ID_UDM_Out"))
        DG.Columns.Remove("IDLogicaConteggio")
        ' showAttivo False lists only active counting logics. Language_ID selects the column
        ' Descrizione_<Language_ID>, for example Descrizione_2.
        DG.Columns.Insert(3, CreateDgCombo("tPrLogicaConteggio", "Descrizione", "ID", "IDLogicaConteggio", False, Language_ID))

        ' Column 0 is ID.
        DG.Columns(0).Visible = False
        DG.Columns("Codice").Width = 85
        DG.Columns("Descrizione").Width = 195
        DG.Columns("IDLogicaConteggio").Width = 110
        DG.Columns("ID_UDM_Base").Width = 100
        DG.Columns("ID_UDM_In").Width = 100
        DG.Columns("ID_UDM_Out").Width = 100
        DG.Columns("Attiva").Width = 50

    End Sub

    Public Sub SaveChanges()
        OpenConn()
        ' A row whose Attiva is still null is saved as 1, not NULL.
        For Each lRow As DataRow In tMACC.Rows
            If IsDBNull(lRow("Attiva")) Then
                lRow("Attiva") = 1
            End If
        Next

        ' Each row is marked Unchanged as it is written. The refill that follows picks up the IDs
        ' the database assigned, because the INSERT does not read them back.
        sqladap.AcceptChangesDuringUpdate = True
        sqladap.Update(tMACC)
        tMACC.Rows.Clear()
        sqladap.Fill(tMACC)

    End Sub
    ''' <summary>
    ''' Edits are discarded by reloading from the database, not by DataTable.RejectChanges.
    ''' </summary>
    Public Sub RejectChanges()
        OpenConn()
        tMACC.Rows.Clear()
        sqladap.Fill(tMACC)

    End Sub
    ''' <summary>
    ''' The schema comes from the SELECT result, so the table has no primary key.
    ''' </summary>
    Private Function ReadTable() As DataTable
        Dim tmpDS As New DataSet
        OpenConn()
        sqladap = CreateMACCAdapter()
        sqladap.Fill(tmpDS)
        Return tmpDS.Tables(0)
    End Function
    Private Function CreateMACCAdapter() As OdbcDataAdapter
        OpenConn()
        Dim lsqladap As New OdbcDataAdapter
        Dim lcommand As OdbcCommand

        ' ORDER BY CODICE sets the order in which the grid first shows the rows.
        lcommand = New OdbcCommand("SELECT ID,Codice,Descrizione,IDLogicaConteggio,ID_UDM_Base,ID_UDM_In,ID_UDM_Out,Attiva FROM dbo.tPrRisorsa ORDER BY CODICE", odbcConn)
        lsqladap.SelectCommand = lcommand

        ' ODBC binds "?" by position: the order of the Parameters.Add calls must match the order
        ' of the placeholders, whatever the parameter names are.
        lcommand = New OdbcCommand("INSERT INTO dbo.tPrRisorsa (Codice,Descrizione,IDLogicaConteggio,ID_UDM_Base,ID_UDM_In,ID_UDM_Out,Attiva) VALUES (?,?,?,?,?,?,?)", odbcConn)
        lcommand.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        lcommand.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        lcommand.Parameters.Add("@IDLogicaConteggio", OdbcType.Int, 1, "IDLogicaConteggio")
        lcommand.Parameters.Add("@ID_UDM_Base", OdbcType.Int, 1, "ID_UDM_Base")
        lcommand.Parameters.Add("@ID_UDM_In", OdbcType.Int, 1, "ID_UDM_In")
        lcommand.Parameters.Add("@ID_UDM_Out", OdbcType.Int, 1, "ID_UDM_Out")
        lcommand.Parameters.Add("@Attiva", OdbcType.Bit, 1, "Attiva")

        lsqladap.InsertCommand = lcommand

        ' ID is added last because its "?" is the last one, in the WHERE clause.
        lcommand = New OdbcCommand("UPDATE dbo.tPrRisorsa SET Codice = ?, Descrizione = ?, IDLogicaConteggio=?,ID_UDM_Base=?,ID_UDM_In=?,ID_UDM_Out=?,Attiva = ? WHERE ID = ?", odbcConn)
        lcommand.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        lcommand.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        lcommand.Parameters.Add("@IDLogicaConteggio", OdbcType.Int, 1, "IDLogicaConteggio")
        lcommand.Parameters.Add("@ID_UDM_Base", OdbcType.Int, 1, "ID_UDM_Base")
        lcommand.Parameters.Add("@ID_UDM_In", OdbcType.Int, 1, "ID_UDM_In")
        lcommand.Parameters.Add("@ID_UDM_Out", OdbcType.Int, 1, "ID_UDM_Out")
        lcommand.Parameters.Add("@Attiva", OdbcType.Bit, 1, "Attiva")
        lcommand.Parameters.Add("@ID", OdbcType.Int, 4, "ID")

        lsqladap.UpdateCommand = lcommand

        Return lsqladap
    End Function

    ''' <summary>
    ''' Returns 1 when the table is empty, 2 when any row is added, modified or deleted, and 0
    ''' otherwise. Deleted rows are included in the Select so that a deletion also counts as a
    ''' pending change.
    ''' </summary>
    Public Function CheckExit() As Integer
        If tMACC.Rows.Count < 1 Then
            Return 1
        End If

        ' When the loop returns 2, macchList keeps the active rows already read up to that point.
        macchList.Clear()

        ' In Descrizione order, the order of the machine lists of the later pages: IOTable(i),
        ' filled in page 10's list order, belongs to macchList(i).
        For Each lRow As DataRow In tMACC.Select("", "Descrizione", DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
            ' Verifica che non siano state create "nuove" macchine e che non siano state modificate
            If lRow.RowState <> DataRowState.Unchanged Then
                Return 2
            Else
                ' Inactive rows add nothing to macchList.
                If CType(lRow.Item("Attiva"), Boolean) Then
                    Dim lmacc As MaccSettings
                    lmacc = New MaccSettings
                    ' Codice is a fixed-width Char(15) column, so trailing blanks are trimmed for
                    ' Nome. ValidateString receives the untrimmed value.
                    lmacc.Nome = CType(lRow("Codice"), String).Trim
                    lmacc.NomeValidato = ValidateString(CType(lRow("Codice"), String))
                    lmacc.ID = CType(lRow("ID"), Integer)
                    ' The stored ID is used directly as the enLogicaConteggio value.
                    lmacc.LogicaConteggio = CType(CInt(lRow("IDLogicaConteggio")), enLogicaConteggio)
                    macchList.Add(lmacc)
                End If

            End If

        Next


        Return 0
    End Function
End Class
