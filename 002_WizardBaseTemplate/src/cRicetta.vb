' Manages the single recipe table, trk2.tRicette, through one ODBC adapter bound to a grid.
' PopulateGrid builds the adapter once per instance and later only refills. SaveChanges and
' RejectChanges reload the table after writing or discarding edits. CloneRow adds an unsaved copy
' of the grid's selected recipe, with "-2" appended to its code and description.
Imports System.Data.Odbc

Public Class cRicetta
    Private sqladap As OdbcDataAdapter
    Private tRicetta As DataTable

    Public Sub PopulateGrid(ByVal DG As DataGridView)

        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        ' The SELECT has no parameter, so one adapter serves every call. Rows are cleared before a
        ' refill because Fill would otherwise append them again.
        If IsNothing(sqladap) Then
            tRicetta = ReadTable()
            TakeGridEditsAsOnNet(tRicetta)
            DG.DataSource = tRicetta
        Else
            tRicetta.Rows.Clear()
            sqladap.Fill(tRicetta)
        End If
        ' Code and description must be unique and non-empty. New rows default to active.
        With tRicetta
            .Columns("Descrizione").Unique = True
            .Columns("Codice").Unique = True
            .Columns("Attivo").DefaultValue = "True"
            .Columns("Codice").AllowDBNull = False
            .Columns("Descrizione").AllowDBNull = False
            .Columns("fattoreMoltIn").AllowDBNull = False
            .Columns("fattoreMoltOut").AllowDBNull = False
        End With
        With DG
            .Refresh()
            .Columns(0).ReadOnly = True
            .Columns(0).Visible = False
            .Columns("Codice").Width = 120
            .Columns("Descrizione").Width = 365
            .Columns("fattoreMoltIn").Width = 100
            .Columns("fattoreMoltOut").Width = 105
            .Columns("Attivo").Width = 50
        End With
    End Sub
    Public Sub SaveChanges()
        commonFunc.OpenConn()
        For Each DR As DataRow In tRicetta.Rows
            ' Rows whose Attivo is still DBNull are sent as active.
            If IsDBNull(DR("Attivo")) Then DR("Attivo") = 1
        Next

        ' Rows are marked unchanged as they are written. The table is then refilled so inserted
        ' rows get their database IDs.
        sqladap.AcceptChangesDuringUpdate = True
        sqladap.Update(tRicetta)
        tRicetta.Rows.Clear()
        sqladap.Fill(tRicetta)
    End Sub
    Public Sub RejectChanges()
        commonFunc.OpenConn()
        tRicetta.Rows.Clear()
        sqladap.Fill(tRicetta)
    End Sub
    ''' <summary>
    ''' Returns 1 for an empty table, 2 when any row has pending changes, and 0 otherwise.
    ''' </summary>
    Public Function CheckExit() As Integer
        If tRicetta.Rows.Count < 1 Then
            CheckExit = 1
            Exit Function
        End If
        For Each dr As DataRow In tRicetta.Rows
            If dr.RowState <> DataRowState.Unchanged Then
                CheckExit = 2
                Exit Function
            End If
        Next
        CheckExit = 0
    End Function
    Private Function ReadTable() As DataTable
        Dim ds As New DataSet
        commonFunc.OpenConn()
        sqladap = CreateRicAdapter()
        sqladap.Fill(ds)
        ReadTable = ds.Tables(0)
    End Function
    Private Function CreateRicAdapter() As OdbcDataAdapter
        commonFunc.OpenConn()
        Dim adap As New OdbcDataAdapter
        Dim cmd As OdbcCommand
        ' No DeleteCommand is built, so only inserts and updates can be saved.
        cmd = New OdbcCommand("SELECT ID,Codice,Descrizione,fattoreMoltIn,fattoreMoltOut,Attivo FROM trk2.tRicette ORDER BY Descrizione", commonFunc.odbcConn)
        adap.SelectCommand = cmd

        cmd = New OdbcCommand("INSERT INTO trk2.tRicette (Codice,Descrizione,fattoreMoltIn,fattoreMoltOut,Attivo ) VALUES (?,?,?,?,?)", commonFunc.odbcConn)
        cmd.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        cmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        cmd.Parameters.Add("@fattoreMoltIn", OdbcType.Int, 1, "fattoreMoltIn")
        cmd.Parameters.Add("@fattoreMoltOut", OdbcType.Int, 1, "fattoreMoltOut")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        adap.InsertCommand = cmd

        cmd = New OdbcCommand("UPDATE trk2.tRicette SET codice=?, Descrizione = ?, fattoreMoltIn=?,fattoreMoltOut=?,Attivo = ? WHERE ID = ?", commonFunc.odbcConn)
        cmd.Parameters.Add("@Codice", OdbcType.Char, 15, "Codice")
        cmd.Parameters.Add("@Descrizione", OdbcType.VarChar, 50, "Descrizione")
        cmd.Parameters.Add("@fattoreMoltIn", OdbcType.Int, 1, "fattoreMoltIn")
        cmd.Parameters.Add("@fattoreMoltOut", OdbcType.Int, 1, "fattoreMoltOut")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        cmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        adap.UpdateCommand = cmd

        CreateRicAdapter = adap
    End Function
    ''' <summary>
    ''' Returns an empty string on success, or a caption message when the selection is not exactly
    ''' one row.
    ''' </summary>
    Public Function CloneRow(ByVal DG As DataGridView)
        Dim warningMsg As String = ""
        If DG.SelectedRows.Count = 1 Then
            ' The copied ItemArray repeats Codice and Descrizione, so uniqueness is lifted until
            ' the "-2" suffix is applied.
            tRicetta.Columns("Descrizione").Unique = False
            tRicetta.Columns("Codice").Unique = False
            ' The row the grid shows as selected, in any sort order.
            Dim drSource As DataRow = CType(DG.SelectedRows.Item(0).DataBoundItem, DataRowView).Row
            ' The copied ID comes along, but the row is Added, so only the InsertCommand columns
            ' are sent on save.
            Dim drNew As DataRow = tRicetta.Rows.Add(drSource.ItemArray)
            drNew.Item("Descrizione") = drSource.Item("Descrizione") & "-2"
            ' Codice is trimmed before the suffix because the Char column may come back padded,
            ' e.g. "AB" stored padded becomes "AB-2". Descrizione is not trimmed. Turning Unique
            ' back on throws if the suffixed values already exist, for example when the same row
            ' is cloned twice.
            drNew.Item("Codice") = Trim(drSource.Item("Codice")) & "-2"
            tRicetta.Columns("Descrizione").Unique = True
            tRicetta.Columns("Codice").Unique = True
        ElseIf DG.SelectedRows.Count = 0 Then
            warningMsg = commonFunc.GetCaption("msgRICDupErr1")
        Else
            warningMsg = commonFunc.GetCaption("msgRICDupErr2")
        End If
        Return warningMsg
    End Function
End Class
