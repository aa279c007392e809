' A wizard step for editing the relations of one machine at a time: the user picks a machine in a
' combo and edits its rows in a grid. Loading, saving, rejecting and exit validation are all
' delegated to the cRelMac instance held in _REL, which every handler shares. EnterAction fills
' the combo, pushes the main caption through the delegate given to the constructor, and tries to
' focus the first row. ExitAction returns the CheckExit status and shows a message for any
' positive value.
Option Explicit On

Public Class ucStep7_REL
    Implements IWizardUserControl

    Private _description As String = "ucStepTemplate"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Relazioni macchina-ricetta"
    ''' <summary>
    ''' Single relation handler kept for the control's lifetime, so unsaved edits survive between
    ''' handlers until SaveChanges or RejectChanges.
    ''' </summary>
    Private _REL As cRelMac = New cRelMac
    ''' <summary>
    ''' Assigned only in the constructor and invoked by EnterAction.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        ' Carica le risorse nella combo
        LoadREL()

        Dim MainCaption As String
        MainCaption = SetCaptions(Me)
        ' The main caption is changed only when SetCaptions returns a value.
        If Not IsNothing(MainCaption) Then
            SetMainCaption.Invoke(MainCaption)
        End If
        ' If the grid has no rows or fewer than three columns, the exception is swallowed and no
        ' cell is focused.
        Try
            dgRelMac.CurrentCell = dgRelMac.Rows(0).Cells(2)
        Catch ex As Exception

        End Try

    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        Dim ExitMessage As String
        Dim StepExitStatus As Integer

        ' Verifica se lo step può essere completato
        StepExitStatus = _REL.CheckExit(cmbMacc.Items.Count)

        If StepExitStatus > 0 Then
            ' The status picks the message key, e.g. status 2 gives "msgRELExitErr2".
            ExitMessage = GetCaption("msgRELExitErr" & Trim(StepExitStatus.ToString))
            MsgBox(ExitMessage, MsgBoxStyle.Exclamation)
        End If


        ' A zero or negative status is returned without showing a message.
        Return StepExitStatus

    End Function
    Public ReadOnly Property Description() As String Implements IWizardUserControl.Description
        Get
            Return _description
        End Get
    End Property
    Public ReadOnly Property ShowNavigateCancel() As Boolean Implements IWizardUserControl.ShowNavigateCancel
        Get
            Return _ShowNavigateCancel
        End Get
    End Property
    Public ReadOnly Property ShowNavigateFinish() As Boolean Implements IWizardUserControl.ShowNavigateFinish
        Get
            Return _ShowNavigateFinish
        End Get
    End Property
    Public ReadOnly Property ShowNavigateNext() As Boolean Implements IWizardUserControl.ShowNavigateNext
        Get
            Return _ShowNavigateNext
        End Get
    End Property

    Public ReadOnly Property ShowNavigatePrevious() As Boolean Implements IWizardUserControl.ShowNavigatePrevious
        Get
            Return _ShowNavigatePrevious
        End Get
    End Property
    Public ReadOnly Property StepCaption() As String Implements IWizardUserControl.StepCaption
        Get
            Return _StepCaption
        End Get
    End Property


    Private Sub ucStep7_REL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    Private Sub LoadREL()

        FillCombo(cmbMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")

    End Sub

    Private Sub cmdCaricaRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCaricaRel.Click
        FillCombo(cmbMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")

    End Sub

    Private Sub cmdSalvaRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalvaRel.Click
        _REL.SaveChanges()
    End Sub


    Private Sub cmdAnnullaRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnullaRel.Click
        _REL.RejectChanges()
    End Sub

    Private Sub cmbMacc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMacc.SelectedIndexChanged
        ' Pending edits of the previous machine are saved before PopulateGrid loads the rows of
        ' the newly selected one.
        If Not _REL.Saved Then
            _REL.SaveChanges()
        End If

        ' The combo is bound by FillCombo, so each item is a DataRowView whose "ID" column is the
        ' machine key.
        Dim row As DataRowView = (cmbMacc.SelectedItem)
        _REL.PopulateGrid(dgRelMac, row("ID"))
        SetCaptions(Me)

    End Sub
    Private Sub dgRelMac_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgRelMac.CellBeginEdit
        EndListEditOnMono(dgRelMac)
        Dim dt As DataTable
        Dim rw As DataRow

        dt = dgRelMac.DataSource

        ' Skips the grid's new-row placeholder: with 3 table rows, row index 3 is not looked up
        ' here.
        If dt.Rows.Count > e.RowIndex Then
            rw = CType(dgRelMac.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            ' Columns 2 and 3 can be edited only on rows added since the last save; on existing
            ' rows the edit is cancelled.
            If rw.RowState <> DataRowState.Added Then
                Select Case e.ColumnIndex
                    Case 2, 3
                        e.Cancel = True
                End Select
            End If
        End If

    End Sub

    Private Sub dgRelMac_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgRelMac.CellEndEdit


    End Sub

    Private Sub dgRelMac_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgRelMac.DataError
        Dim msg As String
        ' A missing required value shows the generic empty-fields message and keeps the cell in
        ' edit.
        If TypeOf e.Exception Is NoNullAllowedException Then
            msg = GetCaption("msgErrCampiVuoti")
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
        If TypeOf e.Exception Is ConstraintException Then
            ' The message depends on the column, e.g. a constraint failure in column 3 uses
            ' "msgRelDataErr3".
            msg = GetCaption("msgRelDataErr" & Trim(e.ColumnIndex.ToString))
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If

        ' Receives the final Cancel flag set by either branch above.
        DropRefusedEditOnMono(dgRelMac, e.Cancel)
    End Sub
    Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SetMainCaption = delChangeCaption
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub dgRelMac_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgRelMac.SelectionChanged
        ' The column help is refreshed only when exactly one cell is selected.
        If dgRelMac.SelectedCells.Count = 1 Then SetColumnHelp(lblRELHelp_COL, dgRelMac)
    End Sub
End Class
