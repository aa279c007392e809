' Keeps one DataTable per machine of the raw-value fields read from trk2.tRawValuesCfg, plus a
' local TagMovicon column the user fills by picking a tag in the grid. The constructor and
' RejectChanges rebuild every table from the database. PopulateGrid binds the table at a given
' array index and marks fields as required according to the machine's counting logic from
' StartClass.macchList. CheckExit checks that each required field has a tag, and CreateIOList
' hands the tables to StartClass.IOTable. Nothing is written back, since the adapter has only a
' SELECT.
Imports System.Data.Odbc

Public Class cIO

    Private sqladap As Odbc.OdbcDataAdapter ' Adapter Conf 

    Private tIO() As DataTable

    Private IDMac As Integer = -1
    Dim MacIdx As Integer = -1

    Public Sub PopulateGrid(ByVal DG As DataGridView, ByVal IDMacchina As Integer, ByVal Index As Integer, Optional ByVal ForceDataSource As Boolean = False)
        ' The grid is rebound only when the machine changes or the caller forces it. Otherwise the
        ' bound table stays, and only the flags and columns are applied again.
        If (IDMacchina <> IDMac) Or ForceDataSource Then
            IDMac = IDMacchina
            MacIdx = Index
            ' Mono would put the kept combo column first on the new binding: the binding builds
            ' them all again in the SELECT's order, as on the first call. Unbound first, as Mono
            ' fails to clear the columns of a grid whose current cell is in the hidden first column.
            DG.DataSource = Nothing
            DG.Columns.Clear()
            DG.DataSource = tIO(Index)
        End If

        Dim LogicaConteggio As Integer

        ' Obbligatorio is opened for writing only for the flag loop, then locked together with the
        ' name columns so the grid cannot edit them.
        tIO(Index).Columns("Obbligatorio").ReadOnly = False
        For Each R As DataRow In tIO(Index).Rows
            ' If IDMac is not in macchList the lookup gives 0. With lcLordiBuoni, PzTot and PzOK
            ' become required; with lcBuoniScarto, PzOK and PzSC; with lcLordiScarto, PzTot and
            ' PzSC.
            LogicaConteggio = GetMaccLogicaConteggio(IDMac)
            ' Flags are only set, never cleared.
            If R("NomeCampo") = "PzTot" And (LogicaConteggio = enLogicaConteggio.lcLordiBuoni Or LogicaConteggio = enLogicaConteggio.lcLordiScarto) Then R("Obbligatorio") = 1
            If R("NomeCampo") = "PzOK" And (LogicaConteggio = enLogicaConteggio.lcLordiBuoni Or LogicaConteggio = enLogicaConteggio.lcBuoniScarto) Then R("Obbligatorio") = 1
            If R("NomeCampo") = "PzSC" And (LogicaConteggio = enLogicaConteggio.lcBuoniScarto Or LogicaConteggio = enLogicaConteggio.lcLordiScarto) Then R("Obbligatorio") = 1
        Next

        tIO(Index).Columns("NomeCampo").ReadOnly = True
        tIO(Index).Columns("NomeCampoVisualizzato").ReadOnly = True
        tIO(Index).Columns("Obbligatorio").ReadOnly = True

        DG.Refresh()
        DG.Columns(0).ReadOnly = True
        DG.AllowUserToAddRows = False
        DG.Columns(0).Visible = False
        DG.Columns("NomeCampo").Visible = False
        ' TagMovicon is last, at index 4 after ID, NomeCampo, NomeCampoVisualizzato and
        ' Obbligatorio. The combo inserted at 4 takes its place under the same name, which the
        ' width line below looks up.
        DG.Columns.Remove("TagMovicon")

        DG.Columns.Insert(4, commonFunc.CreateMoviconTagCombo(StartClass.tagList, "TagMovicon"))

        DG.Columns("NomeCampoVisualizzato").Width = 250
        DG.Columns("Obbligatorio").Width = 100
        DG.Columns("TagMovicon").Width = 390

        DG.Columns("Obbligatorio").ReadOnly = True
        DG.Columns("NomeCampoVisualizzato").ReadOnly = True

    End Sub
    Public Sub RejectChanges(ByVal NumMac As Integer)
        ' Rereads every table, which drops all chosen tags because TagMovicon exists only locally.
        CreateTables(NumMac)
    End Sub
    Private Function ReadTable() As DataTable
        Dim myDS As New DataSet
        commonFunc.OpenConn()


        sqladap = CreateIOAdapter()
        sqladap.Fill(myDS)

        Return myDS.Tables(0)
    End Function
    Private Function CreateIOAdapter() As OdbcDataAdapter

        commonFunc.OpenConn()

        Dim Adapter As OdbcDataAdapter
        Adapter = New OdbcDataAdapter
        ' The display-name column is picked by language, for example NomeCampoVisualizzato_1 for
        ' Language_ID 1. It is aliased so the grid code can use the same name in every language.
        Dim cmd As New OdbcCommand("SELECT ID ,NomeCampo ,NomeCampoVisualizzato_" & commonFunc.Language_ID.ToString().Trim() & " as NomeCampoVisualizzato ,Obbligatorio  FROM trk2.tRawValuesCfg  ORDER BY ID", commonFunc.odbcConn)
        Adapter.SelectCommand = cmd

        Return Adapter
    End Function
    ''' <summary>
    ''' 0 complete, 1 table count wrong or a table missing, 2 a required field without tag; IdxMacErr
    ''' then holds the machine's array index.
    ''' </summary>
    Public Function CheckExit(ByVal NumMac As Integer, ByRef IdxMacErr As Integer) As Integer

        ' IdxMacErr is left untouched when the count check fails. A DBNull TagMovicon counts as
        ' missing, and Obbligatorio is read as a Boolean, so any nonzero flag makes the field
        ' required.
        If tIO.Length <> NumMac Then Return 1
        IdxMacErr = -1
        For index As Integer = tIO.GetLowerBound(0) To tIO.GetUpperBound(0)
            If Not IsNothing(tIO(index)) Then
                For Each row As DataRow In tIO(index).Rows
                    If IsDBNull(row.Item("TagMovicon")) Then
                        If row.Item("Obbligatorio") Then
                            IdxMacErr = index
                            Return 2
                        End If

                    End If
                Next
            Else
                Return 1
            End If

        Next
        Return 0

    End Function

    Public Sub CreateIOList()
        StartClass.IOTable.Clear()
        ' Tables go into IOTable in index order before CompilaIOesistenti runs on them.
        For index As Integer = tIO.GetLowerBound(0) To tIO.GetUpperBound(0)
            StartClass.IOTable.Add(tIO(index))
        Next
        StartClass.CompilaIOesistenti()
    End Sub
    Public Sub CreateTables(ByVal count As Int16)

        ' Preserve keeps existing tables so they can be disposed below; a count of 3 gives slots 0
        ' to 2.
        ReDim Preserve tIO(count - 1)

        For index As Int16 = LBound(tIO) To UBound(tIO)
            If Not IsNothing(tIO(index)) Then
                tIO(index).Dispose()
                tIO(index) = Nothing
            End If
            ' Each ReadTable builds a new adapter into sqladap, so only the last one is kept.
            tIO(index) = ReadTable()
            tIO(index).Columns.Add("TagMovicon", GetType(String))
        Next
    End Sub
    Private Function GetMaccLogicaConteggio(ByVal IDMacchina As Integer) As Integer

        ' Linear search over the machine list. With no match the function ends without Return and
        ' yields 0, the Integer default.
        For index = 0 To StartClass.macchList.Count - 1
            Dim maccSett As MaccSettings = StartClass.macchList.Item(index)
            If maccSett.ID = IDMacchina Then
                Return StartClass.macchList.Item(index).LogicaConteggio
            End If
        Next

    End Function

    Public Sub New(ByVal NumMac As Integer)
        CreateTables(NumMac)
    End Sub
End Class
