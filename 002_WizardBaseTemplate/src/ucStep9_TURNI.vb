''' <summary>
''' A wizard step for editing the shift rows of one machine at a time in a grid. EnterAction fills
''' the machine combo, applies captions and tries to focus a cell; ExitAction asks the shared cTurni
''' object to check the step and reports its error code. Choosing a machine saves pending edits,
''' then reloads the grid for that machine's ID. The buttons create, save, discard or copy shifts,
''' all through the same cTurni instance. Grid handlers lock two columns on stored rows and turn
''' typed start and end times into duration, start hour and minute, and a next-day flag.
''' </summary>
Public Class ucStep9_TURNI
    Implements WizardBaseTemplate.IWizardUserControl

    ''' <summary>
    ''' Always returns 0. Combo filling comes before the captions and the caption update.
    ''' </summary>
    Public Function EnterAction() As Integer Implements WizardBaseTemplate.IWizardUserControl.EnterAction

        LoadTUR()

        Dim caption As String = SetCaptions(Me)
        ' SetCaptions can return Nothing, and the main caption changes only when it returns text.
        If Not IsNothing(caption) Then SetMainCaption(caption)
        Try
            ' Row 0 is missing when the grid is empty, and the exception this raises is swallowed
            ' so that entering the step still succeeds.
            dgTurni.CurrentCell = dgTurni.Rows(0).Cells(2)
        Catch ex As Exception

        End Try

        Return 0
    End Function

    Public Function ExitAction() As Integer Implements WizardBaseTemplate.IWizardUserControl.ExitAction

        Dim outError As Integer
        Dim msg As String

        ' The machine count in the combo goes to CheckExit, and its result is returned unchanged.
        outError = _TURNI.CheckExit(cmbTurniMacc.Items.Count)

        If outError > 0 Then

            ' The message key ends with the error code, so a code of 2 reads "msgTurniExitErr2".
            msg = GetCaption("msgTurniExitErr" & Trim(outError.ToString))
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If

        Return outError

    End Function

    Private _description As String = "ucStepTemplate"
    Public ReadOnly Property Description() As String Implements WizardBaseTemplate.IWizardUserControl.Description
        Get
            Return _description
        End Get

    End Property

    ''' <summary>
    ''' Like the description and caption above, these navigation flags are only set here: Cancel,
    ''' Next and Previous are shown and Finish is hidden.
    ''' </summary>
    Private _ShowNavigateCancel As Boolean = True
    Public ReadOnly Property ShowNavigateCancel() As Boolean Implements WizardBaseTemplate.IWizardUserControl.ShowNavigateCancel
        Get
            Return _ShowNavigateCancel
        End Get

    End Property

    Private _ShowNavigateFinish As Boolean = False
    Public ReadOnly Property ShowNavigateFinish() As Boolean Implements WizardBaseTemplate.IWizardUserControl.ShowNavigateFinish
        Get
            Return _ShowNavigateFinish
        End Get

    End Property

    Private _ShowNavigateNext As Boolean = True
    Public ReadOnly Property ShowNavigateNext() As Boolean Implements WizardBaseTemplate.IWizardUserControl.ShowNavigateNext
        Get
            Return _ShowNavigateNext
        End Get

    End Property

    Private _ShowNavigatePrevious As Boolean = True
    Public ReadOnly Property ShowNavigatePrevious() As Boolean Implements WizardBaseTemplate.IWizardUserControl.ShowNavigatePrevious
        Get
            Return _ShowNavigatePrevious
        End Get

    End Property

    Private _StepCaption As String = "Turni"
    Public ReadOnly Property StepCaption() As String Implements WizardBaseTemplate.IWizardUserControl.StepCaption
        Get
            Return _StepCaption
        End Get

    End Property

    ''' <summary>
    ''' Holds the grid data and pending edits for the selected machine; every button and the combo
    ''' handler work on this one instance.
    ''' </summary>
    Private _TURNI As New cTurni
    ''' <summary>
    ''' Set only by the constructor and called in EnterAction.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption

    Private Sub ucStep9_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

    Private Sub LoadTUR()
        ' The selection handler reads each combo item as a DataRowView with an "ID" column, and
        ' ExitAction reads the item count.
        FillCombo(Me.cmbTurniMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")
    End Sub

    Private Sub cmdCreaTurni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreaTurni.Click
        Dim res As DialogResult
        Dim msg As String

        res = dlgCreazioneTurni.ShowDialog
        ' Shifts are created only after the dialog returns OK and the user then answers Yes.
        If res = Windows.Forms.DialogResult.OK Then
            msg = GetCaption("msgCreaTurni")
            ' An empty caption falls back to the built-in warning that the machine's shifts will
            ' be overwritten.
            If msg = "" Then
                msg = "ATTENZIONE: I turni della macchina corrente verranno sovrascritti! Continuare?"
            End If
            If MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Exclamation) = MsgBoxResult.Yes Then
                ' Mono would open the current cell on each shift added and lose a row of the grid.
                If OnMono Then dgTurni.CurrentCell = Nothing
                _TURNI.CreaTurni(dlgCreazioneTurni.TabellaBase)
            End If
        End If
    End Sub

    Private Sub cmdSalvaTurni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalvaTurni.Click
        _TURNI.SaveChanges()
    End Sub

    Private Sub cmdAnnullaTurni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnullaTurni.Click
        _TURNI.RejectChanges()
    End Sub

    Private Sub cmdDuplicaTurni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDuplicaTurni.Click
        Dim res As DialogResult
        Dim msg As String

        res = dlgCopiaSuMacchina.ShowDialog
        If res = Windows.Forms.DialogResult.OK Then
            ' The fallback message is prepared first but shown only when both machines are the
            ' same.
            msg = GetCaption("msgCopiaTurni")
            If msg = "" Then
                msg = "E' stata selezionata la stessa macchina, la copia non può avvenire"
            End If
            ' The comparison is on the two combos' SelectedValue objects, so copying onto the
            ' machine being edited is refused.
            If dlgCopiaSuMacchina.cmbMacchine.SelectedValue = cmbTurniMacc.SelectedValue Then
                MsgBox(msg)
            Else
                _TURNI.CopiaSuMacchina(dlgCopiaSuMacchina.cmbMacchine.SelectedValue)
            End If
        End If
    End Sub

    Private Sub cmbTurniMacc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTurniMacc.SelectedIndexChanged
        ' Unsaved edits are written before the grid is reloaded for another machine.
        If _TURNI.Saved = False Then _TURNI.SaveChanges()
        Dim myRow As DataRowView = cmbTurniMacc.SelectedItem
        _TURNI.PopulateGrid(dgTurni, myRow("ID"))
        ' Captions are applied again after the grid is repopulated, and the return value is
        ' ignored here.
        SetCaptions(Me)
    End Sub

    Private Sub dgTurni_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgTurni.CellBeginEdit
        EndListEditOnMono(dgTurni)
        ' The row the grid shows, in any sort order; the table also holds the shifts deleted since
        ' the last save. The grid's new-row placeholder has no row, or one not yet in the table.
        Dim rv As DataRowView = TryCast(dgTurni.Rows(e.RowIndex).DataBoundItem, DataRowView)
        ' Columns 2 and 3 stay editable on new rows and on rows added since the last save. For
        ' rows already stored, which are Unchanged or Modified, editing them is cancelled.
        If rv IsNot Nothing AndAlso Not rv.IsNew Then
            If rv.Row.RowState <> DataRowState.Added Then
                Select Case e.ColumnIndex
                    Case 2, 3
                        e.Cancel = True
                End Select
            End If
        End If
    End Sub

    Private Sub dgTurni_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgTurni.CellEndEdit

    End Sub

    Private Sub dgTurni_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgTurni.CellValidating
        Dim goNext As Boolean = False
        Dim oraInizio As Date
        Dim oraFine As Date
        Dim durata As TimeSpan
        Dim durMM As Integer

        ' Column 9 is the start time and column 10 the end time, since editing one reads the other
        ' from "OraFine" or "OraInizio".
        If e.ColumnIndex = 9 Or e.ColumnIndex = 10 Then
            ' The typed text: Mono hands the parsed Date as e.FormattedValue, .NET the text.
            Dim testoOrario As Object = dgTurni.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue
            ' An empty entry skips all checks and leaves the derived cells as they are.
            If testoOrario <> "" Then

                If IsDate(testoOrario) = False Then
                    Dim msg As String

                    msg = GetCaption("msgFormatoOra")
                    If msg = "" Then
                        msg = "Inserire l'orario nel formato HH:MM"
                    End If
                    MsgBox(msg)
                    ' Cancelling keeps the focus in the cell until a valid time is entered.
                    e.Cancel = True
                Else
                    If e.ColumnIndex = 9 Then
                        ' When the start is edited, the stored end time becomes oraFine and the
                        ' typed start oraInizio. The other branch does the reverse.
                        If dgTurni.Rows(e.RowIndex).Cells("OraFine").Value IsNot System.DBNull.Value Then
                            oraFine = dgTurni.Rows(e.RowIndex).Cells("OraFine").Value
                            ' Assigning the time-of-day text back keeps only the time. This puts
                            ' the stored value on the same base date as the typed one, so the
                            ' subtraction compares clock times alone.
                            oraFine = oraFine.TimeOfDay.ToString
                            goNext = True
                        End If
                        oraInizio = testoOrario
                    Else
                        If dgTurni.Rows(e.RowIndex).Cells("OraInizio").Value IsNot System.DBNull.Value Then
                            oraInizio = dgTurni.Rows(e.RowIndex).Cells("OraInizio").Value
                            oraInizio = oraInizio.TimeOfDay.ToString
                            goNext = True
                        End If
                        oraFine = testoOrario
                    End If


                    ' Nothing is derived until both start and end hold a value.
                    If goNext = True Then
                        If oraFine > oraInizio Then
                            durata = oraFine.Subtract(oraInizio)
                            ' Example: 08:00 to 16:30 gives 8*60+30 = 510 minutes, HHStart 8,
                            ' MMStart 0 and EndsNextDay 0.
                            durMM = durata.Hours * 60 + durata.Minutes
                            dgTurni.Rows(e.RowIndex).Cells("DurationMin").Value = durMM
                            dgTurni.Rows(e.RowIndex).Cells("HHStart").Value = oraInizio.Hour
                            dgTurni.Rows(e.RowIndex).Cells("MMStart").Value = oraInizio.Minute
                            dgTurni.Rows(e.RowIndex).Cells("EndsNextDay").Value = 0
                        Else
                            ' Example: 22:00 to 06:00 moves the end one day forward, which gives
                            ' 480 minutes and EndsNextDay 1.
                            oraFine = oraFine.AddDays(1)
                            durata = oraFine.Subtract(oraInizio)
                            ' An end equal to the start is a whole day, 1440 minutes.
                            durMM = durata.TotalMinutes
                            dgTurni.Rows(e.RowIndex).Cells("DurationMin").Value = durMM
                            dgTurni.Rows(e.RowIndex).Cells("HHStart").Value = oraInizio.Hour
                            dgTurni.Rows(e.RowIndex).Cells("MMStart").Value = oraInizio.Minute
                            dgTurni.Rows(e.RowIndex).Cells("EndsNextDay").Value = 1
                        End If
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub dgTurni_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgTurni.DataError
        Dim msg As String

        ' Each of these three exception types shows a message and cancels. Any other exception
        ' leaves e.Cancel as the grid set it.
        If TypeOf e.Exception Is NoNullAllowedException Then
            msg = GetCaption("msgErrCampiVuoti")
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If

        If TypeOf e.Exception Is ConstraintException Then
            ' The key ends with the column index, so column 3 reads "msgTurniDataErr3".
            msg = GetCaption("msgTurniDataErr" & Trim(e.ColumnIndex.ToString))
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If

        ' Mono parses the typed time before CellValidating and reports a text that is no time here.
        If TypeOf e.Exception Is FormatException Then
            MsgBox(GetCaption("msgFormatoOra"))
            e.Cancel = True
        End If
        ' Receives the final Cancel value after all three checks.
        DropRefusedEditOnMono(dgTurni, e.Cancel)
    End Sub

    Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)
        InitializeComponent()
        ' Stores the delegate that EnterAction uses to change the main caption.
        SetMainCaption = delChangeCaption
    End Sub

    Private Sub dgTurni_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgTurni.SelectionChanged
        ' Column help updates only for a single selected cell, and the label stays unchanged for
        ' multiple or no selection.
        If dgTurni.SelectedCells.Count = 1 Then
            SetColumnHelp(lblTURNIHelp_COL, dgTurni)
        End If
    End Sub

End Class
