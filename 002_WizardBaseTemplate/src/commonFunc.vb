' Shared helpers for the wizard pages: a single lazily opened ODBC connection used by every query
' here, builders of combo columns for DataGridView, caption lookups, and Mono-only handlers that
' make grid edits reach bound tables as they do on .NET. Combo lists come from a database table, a
' generated numbered list or a list of strings. Captions are read from tWizardStrings by object
' name, in the column chosen by Language_ID. LeggiIDLinguaDaXML sets Language_ID; until it runs
' the value is -1, and caption queries then ask for column Language_-1. BackUP_DB runs sqlcmd to
' back up a local database and writes a batch file that restores it.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text

Module commonFunc

    Public Const NUM_ALLARMI As Integer = 30
    ''' <summary>True under Mono, whose WinForms needs the lines that test it.</summary>
    Public ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    ''' <summary>
    ''' Opened by OpenConn and not closed here. Every adapter in this module and in cMACC runs on
    ''' it.
    ''' </summary>
    Public odbcConn As OdbcConnection
    ''' <summary>
    ''' -1 also serves as CreateDgCombo's "no language suffix" value.
    ''' </summary>
    Public Language_ID As Integer = -1

    ''' <summary>
    ''' Tag is both the displayed text and the stored value, so the cell holds the string itself.
    ''' Duplicate strings in sourceList appear twice in the list.
    ''' </summary>
    Public Function CreateMoviconTagCombo(sourceList As List(Of String), ByVal columnName As String) As DataGridViewComboBoxColumn

        Dim lcol As New DataGridViewComboBoxColumn
        Dim tmpDT As New DataTable("tTagMovicon" & columnName)

        ' One array is reused, because each Rows.Add sets its values into a new row.
        Dim rowVal(0) As Object
        tmpDT.Columns.Add("Tag", Type.GetType("System.String"))

        For i As Integer = 0 To sourceList.Count - 1
            rowVal(0) = sourceList(i)
            tmpDT.Rows.Add(rowVal)
        Next

        With lcol
            If OnMono Then .CellTemplate = New LookupComboBoxCell
            .DataSource = tmpDT
            .Name = columnName
            .HeaderText = columnName
            .DataPropertyName = columnName
            .DisplayMember = "Tag"
            .ValueMember = "Tag"
            .MaxDropDownItems = 6
        End With

        Return lcol

    End Function


    ''' <summary>
    ''' A leading row with an empty text and a NULL value gives an empty cell an item to match.
    ''' UNION also removes duplicate rows. For example, LangID 2 turns dispField "Descrizione" into
    ''' "Descrizione_2".
    ''' </summary>
    Public Function CreateDgCombo(ByVal tabName As String, ByVal dispField As String, ByVal valueField As String, ByVal columnName As String, Optional ByVal showAttivo As Boolean = True, Optional ByVal LangID As Integer = -1) As DataGridViewComboBoxColumn
        Dim sqlAdap As New OdbcDataAdapter
        Dim ds As New DataSet
        Dim lcol As New DataGridViewComboBoxColumn
        Dim command As OdbcCommand
        Dim sqlText As String = Nothing
        OpenConn()

        If LangID <> -1 Then
            dispField = dispField & "_" & LangID.ToString.Trim
        End If

        If showAttivo Then
            ' The shown text gains the active or inactive caption: for example, Codice "KG " with
            ' Attivo 1 becomes "KG - " followed by the msgAttivo caption. Inactive rows are listed
            ' as well.
            sqlText = "select '' as " & dispField & ", NULL as " & valueField & ", 0 as Attivo" & " union select rtrim(" & dispField & ") + case Attivo when 1 then ' - " & GetCaption("msgAttivo") & "' else ' - " & GetCaption("msgNONAttivo") & "' end as " & dispField & "," & valueField & " , Attivo from " & tabName
        Else
            ' Only rows with Attivo=1 are listed, untrimmed and with no label. A cell holding the
            ' ID of an inactive row then has no matching item, which the grid reports through its
            ' DataError event.
            sqlText = "select '' as " & dispField & ", NULL as " & valueField & " union select " & dispField & "," & valueField & " from " & tabName & " where Attivo=1 "
        End If
        Try
            command = New OdbcCommand(sqlText, odbcConn)
            sqlAdap.SelectCommand = command
            sqlAdap.Fill(ds)
            ' Only the adapter and command are disposed; the shared connection stays open for
            ' later callers.
            sqlAdap.Dispose()
            command.Dispose()

            With lcol
                If OnMono Then .CellTemplate = New LookupComboBoxCell
                .DataSource = ds.Tables(0)
                .Name = columnName
                .HeaderText = columnName
                .DataPropertyName = columnName
                .DisplayMember = dispField
                .ValueMember = valueField
                .MaxDropDownItems = 6
            End With


            Return lcol

        Catch ex As Exception
            MessageBox.Show("Can not open connection ! ")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a fixed list: a blank item, then one item per number. For example, dispString
    ''' "Allarme", numItems 3 and DispBaseIndex 1 give IDs 0, 1, 2 shown as "Allarme 1", "Allarme
    ''' 2", "Allarme 3". With Translate set, dispString is used as a caption key.
    ''' </summary>
    Public Function CreateComboStatico(ByVal dispString As String, numItems As Integer, columnName As String, type As Type, Optional Translate As Boolean = False, Optional DispBaseIndex As Integer = 0) As DataGridViewComboBoxColumn
        Dim firstId As Integer = 0
        Dim lcol As New DataGridViewComboBoxColumn

        Dim allarmiDT As New DataTable("tAllarmi" & columnName)
        Dim rowVal(1) As Object

        If Translate Then
            dispString = GetCaption(dispString)
        End If

        allarmiDT.Columns.Add("ID", System.Type.GetType("System.Int32"))
        allarmiDT.Columns.Add("Descrizione", System.Type.GetType("System.String"))

        ' The type must change while the table is still empty, because a DataColumn's DataType
        ' cannot change once it holds data.
        allarmiDT.Columns("ID").DataType = type

        ' The blank item's value is DBNull, so an empty cell shows a blank entry.
        rowVal(0) = DBNull.Value
        rowVal(1) = ""
        allarmiDT.Rows.Add(rowVal)

        ' firstId is 0, so a numItems of 0 or less leaves only the blank item.
        For i As Integer = firstId To numItems - 1
            rowVal(0) = i
            rowVal(1) = dispString & " " & CStr(i + DispBaseIndex)
            allarmiDT.Rows.Add(rowVal)
        Next
        With lcol
            If OnMono Then .CellTemplate = New LookupComboBoxCell
            .DataSource = allarmiDT
            .Name = columnName
            .HeaderText = columnName
            .DataPropertyName = columnName
            .DisplayMember = "Descrizione"
            .ValueMember = "ID"
            .MaxDropDownItems = 6
        End With

        Return lcol


    End Function
    ''' <summary>
    ''' Called first in a page's CellBeginEdit. Mono's CurrencyManager holds the row that is current
    ''' when the grid's list fills in an edit of its own, which only choosing another row ends: ended
    ''' here, so typed values are stored at once, as on .NET.
    ''' </summary>
    Public Sub EndListEditOnMono(ByVal dg As DataGridView)
        If OnMono Then dg.BindingContext(dg.DataSource).EndCurrentEdit()
    End Sub

    ''' <summary>
    ''' Called last in a page's CellBeginEdit or DataError: Mono would commit the refused value again
    ''' after each message, without end, so there it is dropped.
    ''' </summary>
    Public Sub DropRefusedEditOnMono(ByVal dg As DataGridView, ByVal refused As Boolean)
        If refused AndAlso OnMono Then dg.CancelEdit()
    End Sub

    ''' <summary>
    ''' On Mono, makes a page's table take its grid's edits as on .NET, whose grid hands DBNull for an
    ''' emptied cell and writes a cell only when it was changed: Mono's grid hands "" (so AllowDBNull =
    ''' False never fired) and writes back every cell it leaves (so an unchanged row became modified).
    ''' </summary>
    Public Sub TakeGridEditsAsOnNet(ByVal table As DataTable)
        If Not OnMono Then Return
        ' ColumnChanging runs before the value is stored, so the replacement set there is what the
        ' table keeps and what AllowDBNull checks.
        AddHandler table.ColumnChanging, AddressOf EmptyCellToNull
        AddHandler table.ColumnChanged, AddressOf UnchangedCellKept
    End Sub

    Private Sub EmptyCellToNull(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' Only the exact empty string is replaced; a value of " " is stored as it is. For example,
        ' clearing Descrizione now stores DBNull, which cMACC's AllowDBNull = False refuses.
        If TypeOf e.ProposedValue Is String AndAlso e.ProposedValue = "" Then e.ProposedValue = DBNull.Value
    End Sub

    ''' <summary>A value written as it was leaves the row as it was: the edit it opened is dropped.</summary>
    Private Sub UnchangedCellKept(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' Proposed exists only while an edit is open and Current only for a row in the table;
        ' reading a version the row does not have would throw.
        If Not (e.Row.HasVersion(DataRowVersion.Current) AndAlso e.Row.HasVersion(DataRowVersion.Proposed)) Then Return
        ' Object.Equals compares the boxed values. For example, writing "ABC" back over "ABC"
        ' drops the proposed values, so the row keeps its state (such as Unchanged) and CheckExit
        ' does not count it as changed.
        If Object.Equals(e.Row(e.Column, DataRowVersion.Proposed), e.Row(e.Column, DataRowVersion.Current)) Then e.Row.CancelEdit()
    End Sub

    ''' <summary>
    ''' Lists the rows with Attiva=1, sorted by display text, with no blank item (unlike
    ''' CreateDgCombo). On failure the message is shown and the combo is left as it was.
    ''' </summary>
    Public Sub FillCombo(cmb As ComboBox, ByVal tabName As String, ByVal dispField As String, ByVal valueField As String, ByVal columnName As String)
        Dim sqlAdap As New OdbcDataAdapter
        Dim ds As New DataSet
        Dim command As OdbcCommand
        Dim sqlText As String = Nothing

        OpenConn()
        sqlText = "select " & dispField & "," & valueField & " from " & tabName & " where Attiva=1 order by " & dispField

        Try
            command = New OdbcCommand(sqlText, odbcConn)
            sqlAdap.SelectCommand = command
            sqlAdap.Fill(ds)
            sqlAdap.Dispose()
            command.Dispose()

            With cmb
                .DataSource = ds.Tables(0)
                .Name = columnName
                .DisplayMember = dispField
                .ValueMember = valueField
                .MaxDropDownItems = 6
            End With


        Catch ex As Exception
            MessageBox.Show("Can not open connection ! ")

        End Try


    End Sub

    ''' <summary>
    ''' Adds to lst without clearing it, so calling this twice lists each active row twice. Only ID
    ''' and Nome are filled.
    ''' </summary>
    Public Sub PopulateList(lst As List(Of MaccSettings), ByVal tabName As String, ByVal nomeField As String, ByVal IDField As String)
        Dim sqlAdap As New OdbcDataAdapter
        Dim ds As New DataSet
        Dim command As OdbcCommand
        Dim sqlText As String = Nothing
        Dim lStruct As MaccSettings
        Dim lRow As DataRow


        OpenConn()
        sqlText = "select " & nomeField & "," & IDField & " from " & tabName & " where Attiva=1"

        Try
            command = New OdbcCommand(sqlText, odbcConn)
            sqlAdap.SelectCommand = command
            sqlAdap.Fill(ds)
            sqlAdap.Dispose()
            command.Dispose()

            ' Compila la lista
            For Each lRow In ds.Tables(0).Rows
                ' Reset to its default for each row, so no field from the previous row carries
                ' over.
                lStruct = Nothing
                lStruct.ID = CType(lRow(IDField), Integer)
                lStruct.Nome = CType(lRow(nomeField), String)
                lst.Add(lStruct)
            Next

        Catch ex As Exception
            MessageBox.Show("Can not open connection ! ")
        End Try


    End Sub


    ''' <summary>
    ''' COUNT(DISTINCT) ignores NULL values. For example, countField "Codice" with attivoField
    ''' "Attiva" counts the different codes among rows with Attiva =1. A failure returns 0, the same
    ''' as an empty table.
    ''' </summary>
    Public Function CountDistinct(ByVal tabName As String, ByVal countField As String, Optional ByVal attivoField As String = "") As Integer
        Dim sqlAdap As New OdbcDataAdapter
        Dim command As OdbcCommand
        Dim ds As New DataSet
        Dim sqlText As String = Nothing

        OpenConn()
        sqlText = "select count (distinct " & countField & ") as NUM from " & tabName
        If attivoField <> "" Then sqlText = sqlText & " where " & attivoField & " =1"
        Try
            command = New OdbcCommand(sqlText, odbcConn)
            sqlAdap.SelectCommand = command
            sqlAdap.Fill(ds)
            sqlAdap.Dispose()
            command.Dispose()

            Return CInt(ds.Tables(0).Rows(0).Item("NUM"))

        Catch ex As Exception
            MessageBox.Show("Can not open connection ! ")
            Return 0
        End Try


    End Function



    ''' <summary>
    ''' Only checks that the object exists, not its State, so a connection closed later is not
    ''' reopened here.
    ''' </summary>
    Public Sub OpenConn()
        If IsNothing(odbcConn) Then
            odbcConn = New OdbcConnection(projectSettings.connectionString)
            odbcConn.Open()
        End If
    End Sub

    ''' <summary>
    ''' The caption column is chosen by language: LanguageID 2 reads Language_2 as Caption. objName
    ''' is passed as a parameter, with Nothing sent as "". On failure the result is Nothing.
    ''' </summary>
    Public Function ReadCaptions(ByVal objName As String, ByVal LanguageID As Integer) As DataTable
        Dim sqlAdap As New OdbcDataAdapter
        Dim command As OdbcCommand
        Dim ds As New DataSet
        Dim langCol As String
        Dim sqlText As String = Nothing

        OpenConn()
        'Creo il nome della colonna che contiene la lingua
        langCol = "Language_" & Trim(LanguageID.ToString)

        sqlText = "select NomeColonna," & langCol & " as Caption from tWizardStrings where NomeOggetto = ?"
        Try
            command = New OdbcCommand(sqlText, odbcConn)
            command.Parameters.AddWithValue("@NomeOggetto", If(objName, ""))
            sqlAdap.SelectCommand = command
            sqlAdap.Fill(ds)
            sqlAdap.Dispose()
            command.Dispose()

            Return ds.Tables(0)

        Catch ex As Exception
            MessageBox.Show("Can not open connection ! ")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the Caption of the first row found. A failed read (Nothing) or a DBNull caption
    ''' throws inside the Try, shows the message and returns "".
    ''' </summary>
    Public Function GetCaption(ByVal objName As String) As String
        Dim tmpTable As DataTable

        Try
            tmpTable = ReadCaptions(objName, Language_ID)
            If tmpTable.Rows.Count > 0 Then
                Return CType(tmpTable.Rows(0)("Caption"), String)
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The column name is taken from the bound table by the grid index of the selected cell, so the
    ''' help text matches only while grid and table columns keep the same positions. A DataSource
    ''' that is not a DataTable ends in the message box.
    ''' </summary>
    Public Sub SetColumnHelp(lbl As Label, dg As DataGridView)
        Dim tmpTable As DataTable
        Dim foundRows() As DataRow
        Dim colIndex As Integer
        Dim colName As String
        Try
            tmpTable = dg.DataSource
            colIndex = dg.SelectedCells(0).ColumnIndex
            colName = tmpTable.Columns(colIndex).ColumnName

            tmpTable = ReadCaptions(lbl.Name, Language_ID)
            If tmpTable.Rows.Count > 0 Then
                ' The column name is placed inside quotes in the Select filter expression.
                foundRows = tmpTable.Select("NomeColonna='" & colName & "'")
                If foundRows.Length > 0 Then
                    lbl.Text = CType(foundRows(0)("Caption"), String)
                Else
                    lbl.Text = ""
                End If
            Else
                lbl.Text = ""
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Assegna le Captions ai controlli presenti nel controllo passato nel parametro.
    ''' In pratica solo il nome del controllo Panel viene passato
    ''' </summary>
    ''' <param name="currUC">Nome del pannello utente da aggiornare</param>
    ''' <returns>restituisce la Caption associata al pannello</returns>
    Public Function SetCaptions(ByVal currUC As ContainerControl) As String
        Dim tmpTable As DataTable
        Dim foundRows() As DataRow
        Dim dataGV As DataGridView
        Dim dgc As DataGridViewColumn

        ' Only the direct children of currUC are visited, not controls nested in them. Controls
        ' named with "_COL" are blanked first and keep the blank unless a caption exists for them.
        For Each cntrl As Control In currUC.Controls
            If cntrl.Name.Contains("_COL") Then
                cntrl.Text = ""
            End If

            ' The type must match exactly: a class derived from DataGridView goes to the Else
            ' branch and gets a single Text caption.
            If cntrl.GetType.Equals(GetType(DataGridView)) Then
                dataGV = cntrl
                tmpTable = ReadCaptions(dataGV.Name, Language_ID)
                If tmpTable IsNot Nothing AndAlso tmpTable.Rows.Count > 0 Then
                    For Each dgc In dataGV.Columns
                        foundRows = tmpTable.Select("NomeColonna='" & dgc.Name & "'")
                        If foundRows.Length > 0 Then
                            dgc.HeaderText = CType(foundRows(0)("Caption"), String)
                        End If
                    Next
                End If
            Else
                tmpTable = ReadCaptions(cntrl.Name, Language_ID)
                If tmpTable IsNot Nothing AndAlso tmpTable.Rows.Count > 0 Then
                    cntrl.Text = CType(tmpTable.Rows(0)("Caption"), String)
                End If

            End If
        Next

        ' Nome del programma
        tmpTable = ReadCaptions(currUC.Name, Language_ID)
        ' Nothing tells the caller that no caption exists for the panel itself.
        If tmpTable IsNot Nothing AndAlso tmpTable.Rows.Count > 0 Then
            Return CType(tmpTable.Rows(0)("Caption"), String)
        Else
            Return Nothing
        End If


    End Function

    'effettua il backup del database sulla directory corrente del configuratore
    Public Function BackUP_DB() As String
        ' Returns "" on success, otherwise a message. The server name is the text before the
        ' backslash, so "localhost\SQLEXPRESS" gives "localhost". Only a server on this machine is
        ' backed up, because BACKUP TO DISK writes the file on the server's own file system.
        Dim DBServerInstance As String = projectSettings.dbServerInstance
        Dim DBserverName, dbName, outDir As String
        Dim ccmd As String
        Dim ris As Integer
        Dim s As String
        Dim sb As New StringBuilder
        Dim sw As StreamWriter

        DBserverName = (DBServerInstance.Split("\"c))(0)

        If DBserverName.ToLower = "localhost" Or DBserverName = "127.0.0.1" Or DBserverName = "(local)" Or DBserverName.ToUpper = My.Computer.Name.ToUpper Then

            'con i comandi presenti nel file RestoreDB.cmd è possibile ricostruire 
            'un database dal file DBName.bak fornito

            ' prendo la cartella su cui eseguire il backup dal nome del progetto


            outDir = projectSettings.ProjectFileInfoObj.DirectoryName & "\OEE_Backup\"
            dbName = projectSettings.dbName
            If Not Directory.Exists(outDir) Then
                Directory.CreateDirectory(outDir)
            End If
            ' WITH INIT overwrites any earlier backup in the same file, -E logs in with Windows
            ' authentication and -b makes a failed statement end sqlcmd with a non-zero exit code.
            ccmd = "-E -b -S " & projectSettings.dbServerInstance & " -Q ""BACKUP DATABASE " & dbName & " TO DISK='" & outDir & dbName & ".bak' WITH INIT"" "
            ' Blocks until sqlcmd exits. If sqlcmd cannot be started, Process.Start throws to the
            ' caller, since nothing here catches it.
            Using sqlcmd As Process = Process.Start(New ProcessStartInfo("sqlcmd", ccmd) With {.WindowStyle = ProcessWindowStyle.Minimized})
                sqlcmd.WaitForExit()
                ris = sqlcmd.ExitCode
            End Using
            If ris <> 0 Then
                Return "Il backup database ha restituito un errore"
            End If

            'apre uno streamWriter per generare il file di restore e scrivere il primo comando:
            s = "md c:\soltario"
            ' The restore script creates a fixed folder on C:, copies the .bak there from the
            ' script's own folder (%~dp0), then restores with MOVE. This expects the logical file
            ' names to be dbName and dbName_log.
            sb.AppendLine(s)
            s = "copy %~dp0\" & dbName & ".bak c:\soltario /Y"
            sb.AppendLine(s)


            s = "SQLCMD -E -S localhost " & " -Q ""RESTORE DATABASE " & dbName & " FROM DISK='c:\soltario\" & dbName & ".bak' with move '" & dbName & "' TO 'C:\soltario\" & dbName & ".mdf' , move '" & dbName & "_log' TO 'C:\soltario\" & dbName & ".ldf'"" "
            sb.AppendLine(s)
            ' False makes the writer overwrite any earlier RestoreDB.cmd.
            sw = New StreamWriter(outDir & "\RestoreDB.cmd", False)
            Using sw
                sw.Write(sb.ToString())
            End Using

        Else
            Return "Il server DB non è locale. Il backup del database non verrà eseguito"
        End If

        Return ""

    End Function

    ''' <summary>
    ''' A value that is not numeric, including "", gives language 1. IsNumeric accepts "2.5", which
    ''' CInt rounds to 2. The result is then written to the database.
    ''' </summary>
    Public Sub LeggiIDLinguaDaXML()
        Dim soltarioStr As String = GetXmlMessage("Lingua Soltario")
        If IsNumeric(soltarioStr) Then
            Language_ID = CInt(soltarioStr)
        Else
            Language_ID = 1
        End If
        ScriviIDLingua()
    End Sub


    Private Sub ScriviIDLingua()
        Try
            OpenConn()
            Dim ccmd As OdbcCommand = odbcConn.CreateCommand
            ccmd.CommandType = CommandType.Text

            ' With no WHERE clause, every row of trk2.tRunTime gets this LID. A value of 0 or less
            ' is written as 1. Any error is swallowed and leaves Language_ID as it is.
            ccmd.CommandText = "UPDATE  trk2.tRunTime SET LID=" & IIf(Language_ID > 0, Language_ID, 1).ToString
            ccmd.ExecuteNonQuery()
        Catch ex As Exception

        End Try
    End Sub

End Module
