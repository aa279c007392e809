''' <summary>
''' Wizard step that shows the rows of _MACC in dgMAC for editing, saving or discarding. EnterAction
''' fills the grid, applies captions and sends any main caption to the host through the
''' constructor's delegate. Unlike the unit step, it does not read the language setting first.
''' ExitAction returns _MACC.CheckExit and shows a message for nonzero codes. Grid events keep
''' several columns read-only on existing rows, report empty and duplicate values, and keep the
''' column help label in step with a single-cell selection.
''' </summary>
Public Class ucStep5_MACC
    Implements IWizardUserControl
    Private _description As String = "ucStepTemplate"
    ''' <summary>
    ''' Cancel, Next and Previous are offered and Finish is hidden, so this step is never the last
    ''' one.
    ''' </summary>
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Macchine"
    Private _MACC As New cMACC
    ''' <summary>
    ''' Assigned once in the constructor and called from EnterAction only when a caption comes back.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        LoadMACC()
        'imposta i captions
        Dim mCaption As String = SetCaptions(Me)
        ' A Nothing result from SetCaptions leaves the host's main caption untouched.
        If IsNothing(mCaption) = False Then
            SetMainCaption(mCaption)
        End If
        Try
            ' Selects column 1 of the first row. If the grid has no rows, Rows(0) throws and the
            ' catch lets EnterAction still return 0.
            dgMAC.CurrentCell = dgMAC.Rows(0).Cells(1)
        Catch ex As Exception

        End Try

        Return 0
    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        ' The returned code both chooses the message key and goes back to the host unchanged; code
        ' 3 shows "msgMACExitErr3", and 0 shows nothing.
        Dim MACExitError As Integer = _MACC.CheckExit
        If MACExitError <> 0 Then
            Dim s As String = GetCaption("msgMACExitErr" & Trim(MACExitError.ToString()))
            MsgBox(s, MsgBoxStyle.Exclamation)
        End If
        Return MACExitError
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

    Private Sub ucStep5_MACC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub LoadMACC()
        _MACC.PopulateGrid(dgMAC)
    End Sub
    Private Sub cmdCaricaMAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadMACC()
    End Sub

    Private Sub cmdSalvaMAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalvaMAC.Click
        ' Commit and rollback are delegated to _MACC, the object that also populated dgMAC.
        _MACC.SaveChanges()
    End Sub

    Private Sub cmdAnnullaMAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnullaMAC.Click
        _MACC.RejectChanges()
    End Sub

    Private Sub dgMAC_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgMAC.CellBeginEdit
        ' Called before the row's state is read.
        EndListEditOnMono(dgMAC)
        Dim dt As DataTable = CType(dgMAC.DataSource, DataTable)
        ' The new-row placeholder has index dt.Rows.Count, so it fails the count test and is never
        ' locked. On existing rows, columns 1, 3, 4, 5 and 6 are cancelled and only the other
        ' columns stay editable. A row added in this session stays fully editable until it is
        ' saved.
        If dt.Rows.Count > e.RowIndex AndAlso CType(dgMAC.Rows(e.RowIndex).DataBoundItem, DataRowView).Row.RowState <> DataRowState.Added Then
            Select Case e.ColumnIndex
                Case 1, 3, 4, 5, 6
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub dgMAC_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgMAC.DataError
        Dim errMsg As String
        ' A null in a required column and a duplicate value each show their own caption and
        ' cancel. Other exceptions get no message here.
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
        ' Receives e.Cancel after both checks, so it sees the cancel decision for every data
        ' error.
        DropRefusedEditOnMono(dgMAC, e.Cancel)
    End Sub

    Public Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetMainCaption = delChangeCaption
    End Sub

    Private Sub dgMAC_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgMAC.SelectionChanged
        ' Help for the current column is shown only with exactly one selected cell.
        If dgMAC.SelectedCells.Count = 1 Then Call SetColumnHelp(lblMACCHelp_COL, dgMAC)
    End Sub
End Class
