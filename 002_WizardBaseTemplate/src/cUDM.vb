' Loads the trk2.tUDM table into a DataTable bound to a DataGridView, using one ODBC data adapter.
' The same adapter writes grid edits back to the database. PopulateGrid must run first: its first
' call builds the adapter and the table, which SaveChanges, RejectChanges and CheckExit then use.
' Later calls, saves and rejects empty that same DataTable and refill it from the database. The
' grid binding therefore stays in place while its rows are replaced.
Imports System.Data.Odbc

Public Class cUDM
#Region "Declarations"
    ' COMANDI GESTIONE DETTAGLIO
    Private odbcadap As OdbcDataAdapter
    Private tUDM As DataTable
#End Region
    Public Sub PopulateGrid(ByVal DG As DataGridView)
        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        ' Fill the DataTable.
        If IsNothing(odbcadap) Then
            ' On the first call ReadTable also creates odbcadap, so every later call takes the
            ' Else branch.
            tUDM = ReadTable()
            TakeGridEditsAsOnNet(tUDM)
            DG.DataSource = tUDM
        Else
            ' Refilling the bound table, rather than replacing it, keeps DG.DataSource pointing at
            ' the same object.
            tUDM.Rows.Clear()
            odbcadap.Fill(tUDM)
        End If
        ' Rows added in the grid start out as active.
        tUDM.Columns("Attivo").DefaultValue = "True"

        ' Marks the CODICE column as unique. Column is required so AllowDBNull is set to False
        tUDM.Columns("CODICE").Unique = True
        tUDM.Columns("Codice").AllowDBNull = False
        tUDM.Columns("Descrizione").AllowDBNull = False

        DG.Refresh()
        ' Nasconde la colonna ID
        DG.Columns("ID").ReadOnly = True
        DG.Columns("ID").Visible = False
        DG.Columns("Attivo").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DG.Columns("Codice").Width = 150
        DG.Columns("Descrizione").Width = 540
        DG.Columns("Attivo").Width = 50
    End Sub
    Public Sub SaveChanges()
        commonFunc.OpenConn()
        For Each tRow As DataRow In tUDM.Rows
            ' Rows whose Attivo is still null are stored as active.
            If IsDBNull(tRow("Attivo")) Then tRow("Attivo") = 1
        Next
        odbcadap.AcceptChangesDuringUpdate = True
        ' Each row is sent by its row state, and every row that is saved returns to Unchanged.
        odbcadap.Update(tUDM)
        tUDM.Rows.Clear()
        ' Reloading picks up the IDs the database gave to the inserted rows.
        odbcadap.Fill(tUDM)
    End Sub
    Public Sub RejectChanges()
        ' Rejects all changes 
        commonFunc.OpenConn()
        ' Clearing and refilling drops every pending edit and restores the rows as they are in the
        ' database.
        tUDM.Rows.Clear()
        odbcadap.Fill(tUDM)
    End Sub
    Private Function ReadTable() As DataTable
        Dim dataSet As New DataSet
        commonFunc.OpenConn()
        odbcadap = CreateAdapter()
        odbcadap.Fill(dataSet)
        ' Return the DataTable.
        Return dataSet.Tables(0)
    End Function
    Private Function CreateAdapter() As OdbcDataAdapter

        commonFunc.OpenConn()
        ' Create the new DataAdapter.
        Dim adapter As New OdbcDataAdapter

        Dim selectCmd As New OdbcCommand("SELECT ID,Codice,Descrizione,Attivo FROM trk2.tUDM ORDER BY CODICE", commonFunc.odbcConn)
        ' Set the SelectCommand.
        adapter.SelectCommand = selectCmd

        ' Declarations.
        Dim insertCmd As OdbcCommand
        Dim updateCmd As OdbcCommand

        ' ODBC parameters are positional, so the order of the Add calls must match the ? markers.
        ' The last argument of each call names the DataTable column it reads.
        insertCmd = New OdbcCommand( _
            "INSERT INTO trk2.tUDM (Codice, Descrizione, Attivo) VALUES (?, ?, ?)", commonFunc.odbcConn)
        insertCmd.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        insertCmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        insertCmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        adapter.InsertCommand = insertCmd

        updateCmd = New OdbcCommand("UPDATE trk2.tUDM SET Codice = ?, Descrizione = ?, Attivo = ? WHERE ID = ?", commonFunc.odbcConn)
        updateCmd.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        updateCmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        updateCmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        ' Added last, so it fills the WHERE clause and picks the row by its ID column.
        updateCmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        ' Set the UpdateCommand.
        adapter.UpdateCommand = updateCmd
        Return adapter
    End Function
    Function CheckExit() As Integer
        ' Ritorna:
        '   0 = tabella senza modifiche
        '   1 = tabella vuota
        '   2 = tabella con dati modificati
        If tUDM.Rows.Count < 1 Then Return 1
        ' For example, three rows with one edited give 2, while rows that are all Unchanged give
        ' 0.
        For Each tRow As DataRow In tUDM.Rows
            If tRow.RowState <> DataRowState.Unchanged Then
                Return 2
            End If
        Next
        Return 0
    End Function
End Class
