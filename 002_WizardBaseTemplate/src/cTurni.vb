' Manages one machine's weekly shifts in trk2.tTrkShift. The grid shows a weekday combo and start
' and end times that the SELECT computes from hour, minute and duration. Loading follows a
' machine-keyed pattern: the adapter and table are rebuilt when the machine ID changes and
' refilled otherwise. CreaTurni replaces the shifts with a template repeated for weekdays 1 to 7,
' and CopiaSuMacchina writes the current shifts to another machine. Deletes only set Attivo to 0,
' inserts reactivate a matching inactive shift, and the SELECT reads active rows only, so removed
' shifts vanish from view but remain stored.
Imports System.Data.Odbc

Public Class cTurni
    Private sqladap As OdbcDataAdapter
    Private tTurni As DataTable
    ''' <summary>
    ''' Starts at -1, so the first PopulateGrid call rebuilds for any real machine ID.
    ''' </summary>
    Private IDMac As Integer = -1

    Public Sub PopulateGrid(ByVal DG As DataGridView, ByVal IDMacchina As Integer)
        ' The adapter's SELECT is fixed to the machine it was built for. Dropping it here forces a
        ' new one below.
        If IDMacchina <> IDMac Then
            IDMac = IDMacchina
            DG.DataSource = Nothing
            ' Mono would put the kept combo column first on the new binding: the binding builds them
            ' all again in the SELECT's order, as on the first call.
            DG.Columns.Clear()
            If Not IsNothing(tTurni) Then
                tTurni.Dispose()
                tTurni = Nothing
            End If
            If Not IsNothing(sqladap) Then
                sqladap.Dispose()
                sqladap = Nothing
            End If
        End If
        ' Mono's DataGridView mishandles the new-row line of a bound table (see README): hidden there.
        DG.AllowUserToAddRows = Not OnMono
        If IsNothing(sqladap) Then
            tTurni = ReadTable(IDMacchina)
            TakeGridEditsAsOnNet(tTurni)
            DG.DataSource = tTurni
        Else
            tTurni.Rows.Clear()
            sqladap.Fill(tTurni)
        End If
        ' New grid rows belong to the current machine and are active.
        With tTurni
            .Columns("ID_Resource").DefaultValue = IDMacchina
            .Columns("Attivo").DefaultValue = 1
            .Columns("ShiftCode").AllowDBNull = False
            .Columns("Weekday").AllowDBNull = False
            .Columns("OraInizio").AllowDBNull = False
            .Columns("Orafine").AllowDBNull = False
        End With
        With DG
            .Refresh()
            .Columns(0).ReadOnly = True
            ' The WeekDay column is swapped for a combo at index 3, its SELECT position after ID,
            ' Resource and ShiftCode.
            .Columns.Remove("WeekDay")
            .Columns.Insert(3, commonFunc.CreateDgCombo("trk2.vwWizDaysOfWeek", "Giorno", "Weekday", "WeekDay", False, commonFunc.Language_ID))
            ' The stored fields are hidden. Only ShiftCode, WeekDay, OraInizio and OraFine stay
            ' visible.
            .Columns("ID").Visible = False
            .Columns("Resource").Visible = False
            .Columns("HHStart").Visible = False
            .Columns("MMStart").Visible = False
            .Columns("DurationMin").Visible = False
            .Columns("EndsNextDay").Visible = False
            .Columns("ID_Resource").Visible = False
            .Columns("Attivo").Visible = False
            ' The SELECT builds these times as datetimes counted from date 0, so only the time of
            ' day is shown.
            .Columns("OraInizio").DefaultCellStyle.Format = "HH:mm"
            .Columns("OraFine").DefaultCellStyle.Format = "HH:mm"
            .Columns("ShiftCode").Width = 184
            .Columns("WeekDay").Width = 190
            .Columns("OraInizio").Width = 184
            .Columns("OraFine").Width = 183

        End With
    End Sub
    ''' <summary>
    ''' Always returns 0. The refill brings back database IDs and drops rows whose Attivo is now 0.
    ''' </summary>
    Public Function SaveChanges() As Integer
        commonFunc.OpenConn()
        sqladap.Update(tTurni)
        tTurni.Rows.Clear()
        sqladap.Fill(tTurni)
        SaveChanges = 0
    End Function
    Public Sub RejectChanges()
        commonFunc.OpenConn()
        tTurni.Rows.Clear()
        sqladap.Fill(tTurni)
    End Sub
    Public Sub CreaTurni(ByVal tabBase As DataTable)
        'cancella tutti i turni di questa risorsa
        Dim drdest As DataRow
        For Each drdest In tTurni.Rows
            ' Deleting an Added row removes it from the collection, which would break this For
            ' Each. Such rows are skipped here and removed through the view below.
            If drdest.RowState <> DataRowState.Added Then
                drdest.Delete()
            End If
        Next

        'cancella tutti gli aggiunti
        tTurni.DefaultView.RowStateFilter = DataViewRowState.Added
        ' Each Delete removes the Added row outright, so index 0 is always the next one until the
        ' view is empty.
        While tTurni.DefaultView.Count <> 0
            tTurni.DefaultView(0).Delete()
        End While
        tTurni.DefaultView.RowStateFilter = DataViewRowState.CurrentRows

        'ora inserisce
        Dim dr As DataRow
        ' Each template row is added once for every weekday 1 to 7.
        For i As Integer = 1 To 7
            For Each dr In tabBase.Rows
                Dim EndDate As Date = dr("Fine")
                Dim StartDate As Date = dr("Inizio")
                ' For an overnight shift of 22:00 to 06:00, the end moves to the next day: the
                ' span is 8h, which gives 480 minutes and EndsNextDay 1.
                If EndDate < StartDate Then EndDate = EndDate.AddDays(1)
                Dim span As TimeSpan = EndDate.Subtract(StartDate)

                ' Only Hours and Minutes are used. With equal start and end the span is 0, which
                ' becomes 1440 minutes, a full day, with EndsNextDay 1.
                Dim totalMinutes As Integer = span.Hours * 60 + span.Minutes
                If totalMinutes = 0 Then totalMinutes = 1440
                tTurni.Columns("OraInizio").AllowDBNull = True
                tTurni.Columns("OraFine").AllowDBNull = True

                ' Values follow the SELECT order: ID and Resource are empty, then ShiftCode,
                ' WeekDay, HHStart, MMStart, DurationMin, EndsNextDay, ID_Resource, OraInizio and
                ' OraFine. Attivo takes its default of 1.
                tTurni.Rows.Add(Nothing, Nothing, dr("Turno"), i, StartDate.Hour, StartDate.Minute, totalMinutes, IIf(dr("inizio") > dr("fine") Or totalMinutes = 1440, 1, 0), IDMac, dr("Inizio"), dr("fine"))

            Next
        Next

    End Sub
    Private Function ReadTable(ByVal currIDMac As Integer) As DataTable
        Dim ds As New DataSet
        commonFunc.OpenConn()
        sqladap = CreateAdapter(currIDMac)
        sqladap.Fill(ds)
        ReadTable = ds.Tables(0)
    End Function
    Private Function CreateAdapter(ByVal currIDMac As Integer) As OdbcDataAdapter
        commonFunc.OpenConn()
        Dim adap As New OdbcDataAdapter
        Dim cmd As OdbcCommand
        ' OraFine is start plus duration, so a shift past midnight falls on the following date.
        ' Inactive rows are never loaded.
        cmd = New OdbcCommand("SELECT ID,Resource,ShiftCode,WeekDay,HHStart,MMStart,DurationMin,EndsNextDay,ID_Resource,dateadd(mi,MMStart,dateadd(HH,HHstart,0)) as OraInizio, dateadd(mi,MMStart+DurationMin,dateadd(HH,HHstart,0))  as OraFine, Attivo FROM trk2.tTrkShift WHERE ID_Resource=? AND Attivo=1 ORDER BY Weekday,ShiftCode", commonFunc.odbcConn)
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int).Value = currIDMac
        adap.SelectCommand = cmd

        ' The insert becomes an upsert. If the same code, day, start, duration and machine already
        ' exist, possibly inactive, that row is reactivated instead. The placeholders are bound in
        ' order: 6 for EXISTS, 6 for UPDATE and 8 for INSERT.
        cmd = New OdbcCommand("IF EXISTS (SELECT * FROM trk2.tTrkShift WHERE Shiftcode = ? AND Weekday=? AND HHStart=? AND MMStart=? AND DurationMin=? AND ID_Resource=?) " _
                              & "UPDATE trk2.tTrkShift SET Attivo=1 WHERE  Shiftcode = ? AND Weekday=? AND HHStart=? AND MMStart=? AND DurationMin=? AND ID_Resource=? " _
                              & " ELSE  INSERT INTO trk2.tTrkShift (ShiftCode,WeekDay,HHStart,MMStart,DurationMin,EndsNextDay,ID_Resource,Attivo) VALUES (?,?,?,?,?,?,?,?) ", commonFunc.odbcConn)
        cmd.Parameters.Add("@ShiftCode", OdbcType.Char, 15, "ShiftCode")
        cmd.Parameters.Add("@WeekDay", OdbcType.TinyInt, 1, "WeekDay")
        cmd.Parameters.Add("@HHStart", OdbcType.TinyInt, 1, "HHStart")
        cmd.Parameters.Add("@MMStart", OdbcType.TinyInt, 1, "MMStart")
        cmd.Parameters.Add("@DurationMin", OdbcType.Int, 4, "DurationMin")
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int, 4, "ID_Resource")

        cmd.Parameters.Add("@ShiftCode", OdbcType.Char, 15, "ShiftCode")
        cmd.Parameters.Add("@WeekDay", OdbcType.TinyInt, 1, "WeekDay")
        cmd.Parameters.Add("@HHStart", OdbcType.TinyInt, 1, "HHStart")
        cmd.Parameters.Add("@MMStart", OdbcType.TinyInt, 1, "MMStart")
        cmd.Parameters.Add("@DurationMin", OdbcType.Int, 4, "DurationMin")
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int, 4, "ID_Resource")

        cmd.Parameters.Add("@ShiftCode", OdbcType.Char, 15, "ShiftCode")
        cmd.Parameters.Add("@WeekDay", OdbcType.TinyInt, 1, "WeekDay")
        cmd.Parameters.Add("@HHStart", OdbcType.TinyInt, 1, "HHStart")
        cmd.Parameters.Add("@MMStart", OdbcType.TinyInt, 1, "MMStart")
        cmd.Parameters.Add("@DurationMin", OdbcType.Int, 4, "DurationMin")
        cmd.Parameters.Add("@EndsNextDay", OdbcType.Bit, 1, "EndsNextDay")
        cmd.Parameters.Add("@ID_Resource", OdbcType.Int, 4, "ID_Resource")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 4, "Attivo")
        adap.InsertCommand = cmd

        cmd = New OdbcCommand("UPDATE trk2.tTrkShift SET ShiftCode = ?, WeekDay = ?, HHStart=?, MMStart=?,DurationMin=?,EndsNextDay=?, Attivo=? WHERE ID = ?", commonFunc.odbcConn)
        cmd.Parameters.Add("@ShiftCode", OdbcType.Char, 15, "ShiftCode")
        cmd.Parameters.Add("@WeekDay", OdbcType.TinyInt, 1, "WeekDay")
        cmd.Parameters.Add("@HHStart", OdbcType.TinyInt, 1, "HHStart")
        cmd.Parameters.Add("@MMStart", OdbcType.TinyInt, 1, "MMStart")
        cmd.Parameters.Add("@DurationMin", OdbcType.Int, 4, "DurationMin")
        cmd.Parameters.Add("@EndsNextDay", OdbcType.Bit, 1, "EndsNextDay")
        cmd.Parameters.Add("@Attivo", OdbcType.Bit, 1, "Attivo")
        cmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        adap.UpdateCommand = cmd

        ' A delete is soft: the row stays stored with Attivo=0 and can be reactivated by the
        ' insert above.
        cmd = New OdbcCommand("UPDATE trk2.tTrkShift SET Attivo=0 WHERE ID = ?", commonFunc.odbcConn)
        cmd.Parameters.Add("@ID", OdbcType.Int, 4, "ID")
        adap.DeleteCommand = cmd
        CreateAdapter = adap
    End Function
    ''' <summary>
    ''' Returns 1 when empty, 2 when unsaved, 3 when NumMacchine exceeds the CountDistinct result,
    ''' and 0 otherwise.
    ''' </summary>
    Public Function CheckExit(ByVal NumMacchine As Integer) As Integer
        If tTurni.Rows.Count < 1 Then
            CheckExit = 1
            Exit Function
        End If
        If Not Saved() Then
            CheckExit = 2
            Exit Function
        End If
        If NumMacchine > commonFunc.CountDistinct("trk2.tTrkShift", "ID_Resource", "Attivo") Then
            CheckExit = 3
            Exit Function
        End If
        CheckExit = 0

    End Function

    ''' <summary>
    ''' Uses a separate adapter for the destination, so this object's own table and adapter stay on
    ''' the current machine. The copy takes the rows as they are now, including unsaved edits.
    ''' </summary>
    Public Sub CopiaSuMacchina(ByVal destIDMac)
        Dim tdest As DataTable
        Dim ds As New DataSet
        Dim drsource As DataRow
        Dim drdest As DataRow
        Dim sqladaptrg As OdbcDataAdapter

        commonFunc.OpenConn()
        sqladaptrg = CreateAdapter(CInt(destIDMac))
        sqladaptrg.Fill(ds)
        tdest = ds.Tables(0)
        'cancella nella tabella destinaz. tutti quelli che verranno modificati 
        For Each drdest In tdest.Rows
            ' Each of the destination's active shifts is marked for soft deletion on Update.
            drdest.Delete()
        Next

        For Each drsource In tTurni.Rows
            If drsource.RowState <> DataRowState.Deleted Then
                ' Each copy is an Added row, so its copied ID is not sent. It is re-pointed to the
                ' destination machine and marked active. A copy matching an existing shift
                ' reactivates that shift through the InsertCommand.
                drdest = tdest.Rows.Add(drsource.ItemArray)
                drdest("ID_Resource") = destIDMac
                drdest("Resource") = DBNull.Value
                drdest("Attivo") = 1
            End If
        Next
        sqladaptrg.Update(tdest)
    End Sub

    ''' <summary>
    ''' Returns True before any load. Any Added, Modified or Deleted row counts as unsaved.
    ''' </summary>
    Public Function Saved() As Boolean
        If Not tTurni Is Nothing Then
            For Each r As DataRow In tTurni.Rows
                If r.RowState <> DataRowState.Unchanged Then Return False
            Next
        End If
        Return True
    End Function
End Class
