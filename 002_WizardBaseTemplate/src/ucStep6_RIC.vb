''' <summary>
''' A wizard step that shows the recipe data held by a cRicetta instance in the dgRicette grid and
''' lets the user reload, duplicate, save or reject edits. EnterAction fills the grid, sends the
''' step caption through the delegate given to the constructor, and focuses the first row's second
''' cell. ExitAction asks _RIC.CheckExit and, on a non-zero code, shows a localized message and
''' returns that code. The shared _RIC object owns the data, while the grid events here limit edits
''' to existing rows and turn data errors into messages.
''' </summary>
Public Class ucStep6_RIC
    Implements IWizardUserControl


    Private _description As String = "ucStepTemplate"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Ricette"
    Private _RIC As New cRicetta
    ''' <summary>
    ''' Set only by the constructor; EnterAction invokes it whenever SetCaptions returns a caption,
    ''' so it must be non-null before the step is entered.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption


#Region "IWizardUserControl"

    ''' <summary>
    ''' Entering this step
    ''' </summary>
    ''' <returns>An integer indicating success (zero) or failure (non-zero)</returns>
    ''' <remarks>Useful for one time initialization, etc.</remarks>
    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        LoadRIC()
        Dim MainCaption As String = SetCaptions(Me)
        If Not IsNothing(MainCaption) Then
            SetMainCaption(MainCaption)
        End If
        Try
            ' Throws when the grid has no rows or fewer than two columns; the exception is
            ' swallowed, so an empty step still returns 0.
            Me.dgRicette.CurrentCell = Me.dgRicette.Rows(0).Cells(1)
        Catch ex As Exception
            Exit Try
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Exiting this step.
    ''' </summary>
    ''' <returns>An integer indicating success (zero) or failure (non-zero)</returns>
    ''' <remarks>Useful for setting the state of the wizard, etc.</remarks>
    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        'controlli anche di contenuto o no...
        Dim intRet As Integer = _RIC.CheckExit()
        If intRet <> 0 Then
            ' The message key is built from the code, e.g. a CheckExit result of 2 looks up
            ' "msgRICExitErr2".
            Dim msgErrRIC As String = GetCaption("msgRICExitErr" & Trim(intRet.ToString))
            MsgBox(msgErrRIC, MsgBoxStyle.Exclamation)
        End If

        Return intRet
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

#End Region

    Private Sub ucStep6_RIC_Load(sender As Object, e As EventArgs)

    End Sub

    Private Sub LoadRIC()
       _RIC.PopulateGrid(Me.dgRicette)
    End Sub

    Private Sub cmdCaricaRIC_Click(sender As Object, e As EventArgs) Handles cmdCaricaRIC.Click
        _RIC.PopulateGrid(Me.dgRicette)
        ' Unlike the fill done on entry, a manual reload also resizes columns to fit the new
        ' content.
        Me.dgRicette.AutoResizeColumns()
    End Sub

    Private Sub cmdDuplicaRIC_Click(sender As Object, e As EventArgs) Handles cmdDuplicaRIC.Click
        Dim warningMsg As String = _RIC.CloneRow(Me.dgRicette)
        ' CloneRow returns an empty string when there is nothing to warn about.
        If warningMsg <> "" Then
            MsgBox(warningMsg)
        End If
    End Sub

    Private Sub cmdSalvaRIC_Click(sender As Object, e As EventArgs) Handles cmdSalvaRIC.Click
        _RIC.SaveChanges()
    End Sub

    Private Sub cmdAnnullaRIC_Click(sender As Object, e As EventArgs) Handles cmdAnnullaRIC.Click
        _RIC.RejectChanges()
    End Sub

    Private Sub dgRicette_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgRicette.CellBeginEdit
        EndListEditOnMono(dgRicette)
        Dim DtRIC As DataTable = CType(Me.dgRicette.DataSource, DataTable)

        ' The count check skips the grid's new-row placeholder, whose index equals the table row
        ' count; rows in Added state stay fully editable.
        If DtRIC.Rows.Count > e.RowIndex AndAlso CType(dgRicette.Rows(e.RowIndex).DataBoundItem, DataRowView).Row.RowState <> DataRowState.Added Then 'non è in inserimento,quindi è già esistente
            ' For a loaded row, columns 1, 3 and 4 fall through to the cancel below, while any
            ' other column returns and edits normally, e.g. column 3 is locked but column 2 is
            ' not.
            Select Case e.ColumnIndex
                Case 1
                Case 3
                Case 4
                Case Else
                    Return
            End Select
            e.Cancel = True 'reimposta readonly
        End If
    End Sub

    Private Sub dgRicette_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgRicette.DataError
        If TypeOf e.Exception Is NoNullAllowedException Then
            Dim ErrorMessage As String = GetCaption("msgErrCampiVuoti")
            MsgBox(ErrorMessage, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
        If TypeOf e.Exception Is ConstraintException Then
            Dim ErrorMessage As String = GetCaption("msgRICDataErr")
            MsgBox(ErrorMessage, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
        ' Runs after both checks, so it receives Cancel as true only if one of the two handled
        ' exception types occurred; other exceptions leave Cancel as the grid set it.
        DropRefusedEditOnMono(dgRicette, e.Cancel)
    End Sub

    Public Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)
        InitializeComponent()
        SetMainCaption = delChangeCaption
    End Sub

    Private Sub dgRicette_SelectionChanged(sender As Object, e As EventArgs) Handles dgRicette.SelectionChanged
        ' Column help refreshes only when exactly one cell is selected.
        If Me.dgRicette.SelectedCells.Count = 1 Then 'mettiamo un limite, altrimenti la ricerca è inutile, dovrebbe essere 1 cella
            SetColumnHelp(lblRICHelp_COL, dgRicette)
        End If
    End Sub

End Class
