' Loads, edits and saves the recipe-to-resource rows of one machine through an ODBC adapter whose
' table is bound to a DataGridView. PopulateGrid builds the adapter and table on the first call
' and whenever the machine ID changes; otherwise it refills the existing table. SaveChanges and
' RejectChanges reuse that adapter, so PopulateGrid must have run first. CheckExit turns the row
' count, pending edits and a per-machine count into a status code.
Imports System.Data.Odbc

Public Class cRelMac
    Private sqladap As OdbcDataAdapter
    Private tRel As DataTable
    ''' <summary>
    ''' Starts at -1, so the first PopulateGrid call rebuilds everything for any machine ID other
    ''' than -1.
    ''' </summary>
    Private IDMac As Integer = -1

    Public Sub PopulateGrid(ByVal DG As DataGridView, ByVal IDMacchina As Integer)
        ' The SELECT parameter is fixed to IDMac when the adapter is built, so a new machine needs
        ' a new adapter. Setting sqladap to Nothing makes the branch below rebuild it.
        If IDMacchina <> IDMac Then
            IDMac = IDMacchina
            DG.DataSource = Nothing
            ' Mono would put the kept combo column first on the new binding: the binding builds them
            ' all again in the SELECT's order, as on the first call.
            DG.Columns.Clear()
            If Not IsNothing(tRel) Then
                tRel.Dispose()
                tRel = Nothing
            End If
            If Not IsNothing(sqladap) Then
                sqladap.Dispose()
                sqladap = Nothing
            End If
        End If
        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        If IsNothing(sqladap) Then
            tRel = ReadTable()
            TakeGridEditsAsOnNet(tRel)
            DG.DataSource = tRel
        Else
            ' Fill leaves no primary key on this table, so without the clear it would append the
            ' rows again. Those duplicates would also break the Unique constraints set below.
            tRel.Rows.Clear()
            sqladap.Fill(tRel)
        End If
        ' Applied after every load. One recipe can appear only once per machine. New rows take the
        ' current machine and Attivo "True", which the column converts to its own type.
        With tRel
            .Columns("IDRicetta").Unique = True
            .Columns("CodiceRicetta").Unique = True
            .Columns("Attivo").DefaultValue = "True"
            .Columns("IDRisorsa").DefaultValue = IDMacchina
            .Columns("CodiceRicetta").AllowDBNull = False
            .Columns("IDRicetta").AllowDBNull = False
            .Columns("IdealRunRate").AllowDBNull = False
        End With
        With DG
            .Refresh()
            .Columns(0).ReadOnly = True
            ' The IDRicetta text column is replaced by a combo at index 2, its place in the SELECT
            ' after ID and IDRisorsa.
            .Columns.Remove("IDRicetta")
            .Columns.Insert(2, commonFunc.CreateDgCombo("trk2.tRicette", "Descrizione", "ID", "IDRicetta", True, -1))
            .Columns(0).Visible = False
            .Columns("IDRisorsa").Visible = False
            .Columns("IDRicetta").Width = 228
            .Columns("CodiceRicetta").Width = 228
            .Columns("IdealRunRate").Width = 228
            .Columns("Attivo").Width = 55
        End With

    End Sub
    ''' <summary>
    ''' Only inserts and changes have commands. The refill brings back database-assigned IDs for the
    ''' rows just inserted.
    ''' </summary>
    Public Sub SaveChanges()
        commonFunc.OpenConn()
        sqladap.Update(tRel)
        tRel.Rows.Clear()
        sqladap.Fill(tRel)
    End Sub
    ''' <summary>
    ''' Discards unsaved edits by reloading the machine's rows from the database.
    ''' </summary>
    Public Sub RejectChanges()
        commonFunc.OpenConn()
        tRel.Rows.Clear()
        sqladap.Fill(tRel)
    End Sub
    Private Function ReadTable() As DataTable
        Dim ds As New DataSet
        commonFunc.OpenConn()
        sqladap = CreateRELAdapter()
        sqladap.Fill(ds)
        ReadTable = ds.Tables(0)
    End Function
    ''' <summary>
    ''' ODBC binds '?' placeholders by position, so parameter order must match the SQL. Each
    ''' source-column name supplies that row's value during Update.
    ''' </summary>
    Private Function CreateRELAdapter() As OdbcDataAdapter
        commonFunc.OpenConn()
        Dim adap As New OdbcDataAdapter
        Dim cmd As OdbcCommand
        cmd = New OdbcCommand("SELECT ID,IDRisorsa,IDRicetta,CodiceRicetta,IdealRunRate,Attivo FROM trk2.tRelRicettaRisorsa WHERE IDRisorsa=? ORDER BY Attivo DESC,CodiceRicetta", commonFunc.odbcConn)
        cmd.Parameters.Add("@IDRisorsa", OdbcType.Int).Value = IDMac
        adap.SelectCommand = cmd

        cmd = New OdbcCommand("INSERT INTO trk2.tRelRicettaRisorsa (IDRisorsa,IDRicetta,CodiceRicetta,IdealRunRate,Attivo) VALUES (?,?,?,?,?)", commonFunc.odbcConn)
        cmd.Parameters.Add("@IDRisorsa", OdbcType.Int, 1, "IDRisorsa")
        cmd.Parameters.Add("@IDRicetta", OdbcType.Int, 1, "IDRicetta")
        cmd.Parameters.Add("@CodiceRicetta", OdbcType.Char, 15, "CodiceRicetta")
        cmd.Parameters.Add("@IdealRunRate", OdbcType.Int, 1, "IdealRunRate")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        adap.InsertCommand = cmd

        cmd = New OdbcCommand("UPDATE trk2.tRelRicettaRisorsa SET IDRisorsa = ?, IDRicetta = ?, CodiceRicetta=?, IdealRunRate=?,Attivo=? WHERE ID = ?", commonFunc.odbcConn)
        cmd.Parameters.Add("@IDRisorsa", OdbcType.Int, 1, "IDRisorsa")
        cmd.Parameters.Add("@IDRicetta", OdbcType.Int, 1, "IDRicetta")
        cmd.Parameters.Add("@CodiceRicetta", OdbcType.Char, 15, "CodiceRicetta")
        cmd.Parameters.Add("@IdealRunRate", OdbcType.Int, 1, "IdealRunRate")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        cmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        adap.UpdateCommand = cmd

        CreateRELAdapter = adap
    End Function

    ''' <summary>
    ''' The checks run in order and the first one that fails wins: 1 means no rows, 2 means unsaved
    ''' edits, 3 means NumMacchine exceeds the CountDistinct result, and 0 means all checks pass.
    ''' </summary>
    Public Function CheckExit(ByVal NumMacchine As Integer) As Integer
        If tRel.Rows.Count < 1 Then
            CheckExit = 1
            Exit Function
        End If
        If Not Saved() Then
            CheckExit = 2
            Exit Function
        End If
        If NumMacchine > commonFunc.CountDistinct("trk2.tRelRicettaRisorsa", "IDRisorsa", "Attivo") Then
            CheckExit = 3
            Exit Function
        End If
        CheckExit = 0
    End Function

    ''' <summary>
    ''' Returns True when no table has been loaded yet. Any Added, Modified or Deleted row counts as
    ''' unsaved.
    ''' </summary>
    Public Function Saved() As Boolean
        If Not tRel Is Nothing Then
            For Each r As DataRow In tRel.Rows
                If r.RowState <> DataRowState.Unchanged Then Return False
            Next
        End If
        Return True
    End Function
End Class
