''' <summary>
''' Builds a table of shifts: the user picks how many shifts, then types each shift's start time
''' into a grid bound to a DataTable with the columns Turno, Inizio and Fine. CellValidating rejects
''' any start that is not a time or is out of order with the neighbouring rows. CellValidated copies
''' each accepted start into the hidden Fine of the row before it. That makes each shift end where
''' the next one begins, and the last shift end at the first one's start. OK stays disabled until
''' the last row passes validation, and callers then read the result through TabellaBase.
''' </summary>
Public Class dlgCreazioneTurni

    ''' <summary>
    ''' One table instance serves the whole dialog. RiempiGrid fills it, the grid edits it through
    ''' data binding, and TabellaBase hands it out.
    ''' </summary>
    Dim tab As New DataTable
    Public ReadOnly Property TabellaBase() As DataTable
        Get
            Return tab
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilding the grid wipes every time already entered, so the user is asked first. Answering
    ''' No keeps the old rows even though the combo now shows a different count.
    ''' </summary>
    Private Sub cmbNumTurni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumTurni.SelectedIndexChanged
        If dgNumTurni.Rows.Count <> 0 Then
            If MsgBox(GetCaption("msgAnnullareDati"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetCaption("msgAttenzione")) = MsgBoxResult.Yes Then
                RiempiGrid()
            End If
        Else
            RiempiGrid()
        End If
    End Sub

    Private Sub RiempiGrid()
        ' Columns are created only on the first fill. Later fills reuse them, because adding a
        ' second column with the same name to a DataTable throws.
        If tab.Columns.Count = 0 Then
            tab.Columns.Add("Turno", GetType(System.String))
            tab.Columns.Add("Inizio", GetType(Date))
            tab.Columns.Add("Fine", GetType(Date))
        End If
        If tab.Rows.Count > 0 Then
            tab.Rows.Clear()
        End If

        With dgNumTurni

            ' SelectedIndex is zero-based, so index 2 yields three rows numbered 1 to 3, with
            ' empty times.
            For i As Integer = 1 To cmbNumTurni.SelectedIndex + 1
                tab.Rows.Add(i, Nothing, Nothing)
            Next

            .DataSource = tab
            .Columns.Item("Turno").ReadOnly = True
            ' Fine is hidden because it is never typed. CellValidated derives it from the
            ' following row's start.
            .Columns.Item("Fine").Visible = False
            .Columns.Item("Inizio").DefaultCellStyle.Format = "HH:mm"
            .Columns.Item("Turno").Width = 100
            .Columns.Item("Inizio").Width = 120
            .Columns.Item("Turno").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item("Fine").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item("Inizio").SortMode = DataGridViewColumnSortMode.NotSortable
            .Refresh()
        End With
        ' Each refill disables OK again. Only CellValidating turns it back on.
        OK_Button.Enabled = False
        Me.Text = SetCaptions(Me)

    End Sub

    Private Sub dgNumTurni_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgNumTurni.CellValidated
        ' Column 1 is "Inizio" because of the order the columns are added in RiempiGrid. Column 2,
        ' used below, is the hidden "Fine". Mono raises CellValidated before it stores the typed
        ' start, so the start is parsed from the typed text.
        If e.ColumnIndex = 1 Then
            Dim celPrec As DataGridViewCell
            Dim cel As DataGridViewCell
            ' Example with three rows: typing 14:00 in row 1 sets row 0's Fine to 14:00. Typing
            ' 06:00 in row 0 wraps around and sets row 2's Fine.
            If e.RowIndex > 0 Then
                celPrec = dgNumTurni.Rows(e.RowIndex - 1).Cells(e.ColumnIndex + 1)
                cel = dgNumTurni.Rows(e.RowIndex).Cells(e.ColumnIndex)
                celPrec.Value = cel.ParseFormattedValue(cel.EditedFormattedValue, cel.InheritedStyle, Nothing, Nothing)
            Else
                celPrec = dgNumTurni.Rows(dgNumTurni.Rows.Count - 1).Cells(e.ColumnIndex + 1)
                cel = dgNumTurni.Rows(e.RowIndex).Cells(e.ColumnIndex)
                celPrec.Value = cel.ParseFormattedValue(cel.EditedFormattedValue, cel.InheritedStyle, Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub dgNumTurni_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgNumTurni.CellValidating

        If e.ColumnIndex = 1 Then
            Dim Cella As DataGridViewCell
            Dim orarioP As Date
            ' The typed text: Mono hands the parsed Date as e.FormattedValue, .NET the text.
            Dim testoOrario As Object = dgNumTurni.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue
            ' An empty start passes with no checks, so a row may be left blank and skipped.
            If testoOrario <> "" Then
                If Not IsDate(testoOrario) Then
                    MsgBox(GetCaption("msgCreaTurniFormato"))
                    e.Cancel = True
                Else

                    If e.RowIndex > 0 Then
                        'cella precedente
                        Cella = dgNumTurni.Rows(e.RowIndex - 1).Cells(e.ColumnIndex)
                        ' Rows must be filled top-down, because a start cannot be compared with an
                        ' empty previous start.
                        If Cella.FormattedValue = "" Then
                            MsgBox(GetCaption("msgCreaTurniOrdine1"))
                            e.Cancel = True
                        ElseIf Not IsDate(testoOrario) Then
                            MsgBox(GetCaption("msgCreaTurniFormato"))
                            e.Cancel = True
                        Else
                            Dim orarioAnte As DateTime = Cella.FormattedValue
                            orarioP = testoOrario
                            ' Equal times are rejected as well: 08:00 after 08:00 fails, and 08:01
                            ' passes.
                            If orarioP <= orarioAnte Then
                                MsgBox(GetCaption("msgCreaTurniOrdine2"))
                                e.Cancel = True
                            End If
                            ' OK is enabled only by the last row, and only once it has passed the
                            ' order check against the row above.
                            If (e.RowIndex = dgNumTurni.Rows.Count - 1) And Not e.Cancel Then
                                OK_Button.Enabled = True
                            End If
                        End If
                    ElseIf e.RowIndex = 0 And dgNumTurni.RowCount = 1 And Not e.Cancel Then
                        OK_Button.Enabled = True
                    End If
                    ' An earlier row edited later must stay before the next shift's start.
                    If Not e.Cancel And e.RowIndex < dgNumTurni.Rows.Count - 1 Then
                        Cella = dgNumTurni.Rows(e.RowIndex + 1).Cells(e.ColumnIndex)
                        ' AndAlso keeps CDate from running on an empty next start.
                        If Cella.FormattedValue <> "" AndAlso CDate(testoOrario) >= CDate(Cella.FormattedValue) Then
                            MsgBox(GetCaption("msgCreaTurniOrdine2"))
                            e.Cancel = True
                        End If
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the same format message that CellValidating uses.
    ''' </summary>
    Private Sub dgNumTurni_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgNumTurni.DataError
        ' Mono parses the typed start before CellValidating and reports a text that is no time here.
        MsgBox(GetCaption("msgCreaTurniFormato"))
    End Sub

    Private Sub dlgCreazioneTurni_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captions are applied on load and again after every refill in RiempiGrid.
        Me.Text = SetCaptions(Me)
    End Sub
End Class
