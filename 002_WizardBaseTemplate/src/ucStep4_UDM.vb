''' <summary>
''' Wizard step that lists the rows held by _UDM in dgUDM and lets the user edit, save or discard
''' them. On arrival the wizard calls EnterAction, which reads the language setting, fills the grid
''' through _UDM, applies captions and passes any main caption back through the delegate given to
''' the constructor. On leaving, ExitAction returns _UDM.CheckExit and turns a nonzero code into a
''' message. The grid events lock column 1 on rows that already existed, turn empty-field and
''' duplicate-key errors into messages, and refresh the column help label.
''' </summary>
Public Class ucStep4_UDM
    Implements IWizardUserControl
    Private _description As String = "ucStepTemplate"
    ''' <summary>
    ''' These flags tell the wizard host which navigation buttons to offer for this step: Cancel,
    ''' Next and Previous, but not Finish.
    ''' </summary>
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Unità di misura"
    Private _UDM As New cUDM
    ''' <summary>
    ''' Set only by the constructor and invoked by EnterAction whenever SetCaptions returns a
    ''' caption.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        LeggiIDLinguaDaXML()
        LoadUDM()
        'imposta i captions
        Dim mCaption As String = SetCaptions(Me)
        ' When SetCaptions returns Nothing, the main caption is left as it was.
        If IsNothing(mCaption) = False Then
            SetMainCaption(mCaption)
        End If
        Try
            ' Places the cursor on column 1 of the first row. With an empty grid, Rows(0) throws
            ' and the exception is caught, so the step still opens with no current cell.
            dgUDM.CurrentCell = dgUDM.Rows(0).Cells(1)
        Catch ex As Exception

        End Try

        Return 0
    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        ' Zero lets the step be left. Any other code picks the message key and is also returned,
        ' so code 2 shows the caption "msgUDMExitErr2".
        Dim UDMExitError As Integer = _UDM.CheckExit
        If UDMExitError <> 0 Then
            Dim s As String = GetCaption("msgUDMExitErr" & Trim(UDMExitError.ToString()))
            MsgBox(s, MsgBoxStyle.Exclamation)
        End If
        Return UDMExitError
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

    Private Sub ucStep4_UDM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub LoadUDM()
        _UDM.PopulateGrid(dgUDM)
    End Sub
    Private Sub cmdLoadUDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadUDM()
    End Sub

    ''' <summary>
    ''' Saving and discarding are both left to _UDM, the same object that filled the grid.
    ''' </summary>
    Private Sub cmdSaveUDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveUDM.Click
        _UDM.SaveChanges()
    End Sub

    Private Sub cmdAnnullaUDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnullaUDM.Click
        _UDM.RejectChanges()
    End Sub

    Private Sub dgUDM_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgUDM.CellBeginEdit
        ' Runs first, before the edited row's state is examined.
        EndListEditOnMono(dgUDM)
        Dim dt As DataTable = CType(dgUDM.DataSource, DataTable)
        ' The count test skips the grid's new-row placeholder, whose index equals dt.Rows.Count.
        ' On a 5-row table, row 5 fails the test and stays editable. On rows whose state is not
        ' Added, editing column 1 is cancelled, so that value can only be typed on rows added
        ' since the last save or reject.
        If dt.Rows.Count > e.RowIndex AndAlso CType(dgUDM.Rows(e.RowIndex).DataBoundItem, DataRowView).Row.RowState <> DataRowState.Added Then
            Select Case e.ColumnIndex
                Case 1
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub dgUDM_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgUDM.DataError
        Dim errMsg As String
        ' Only null and constraint errors get a message and set e.Cancel. Other data errors pass
        ' through without a message and with e.Cancel unchanged here.
        If TypeOf e.Exception Is NoNullAllowedException Then
            errMsg = GetCaption("msgErrCampiVuoti")
            MsgBox(errMsg, MsgBoxStyle.Exclamation)
            e.Cancel = True

        End If
        If TypeOf e.Exception Is ConstraintException Then
            errMsg = GetCaption("msgErrCodiciUguali")
            MsgBox(errMsg, MsgBoxStyle.Exclamation)
            e.Cancel = True

        End If
        ' Called for every data error and given the final cancel decision, whether or not a
        ' message was shown.
        DropRefusedEditOnMono(dgUDM, e.Cancel)
    End Sub

    Public Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetMainCaption = delChangeCaption
    End Sub

    Private Sub dgUDM_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgUDM.SelectionChanged
        ' The help label changes only when exactly one cell is selected. Selecting several cells,
        ' or none, leaves it as it was.
        If dgUDM.SelectedCells.Count = 1 Then Call SetColumnHelp(lblUDMHelp_COL, dgUDM)
    End Sub
End Class
