''' <summary>
''' A wizard page for assigning I/O to machines: a combo lists the machines, and a grid shows the
''' I/O data that a cIO object holds for the selected one. Entering the page refills the combo,
''' creates or resizes the cIO tables, builds the I/O list and binds the grid. Leaving the page asks
''' cIO to check every machine and returns its message number. The InitIO flag makes the combo's
''' change handler do nothing while the list is being refilled. The reload and cancel buttons
''' rebuild the same state, and cancel first discards pending edits.
''' </summary>
Public Class ucStep10_IO
    Implements IWizardUserControl

#Region "Class Variables"

    Private _description As String = "ucStepTemplate"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Assegnazione I/O"
    ''' <summary>
    ''' Created on first load or selection change and reused afterwards; its tables are sized to the
    ''' machine count in the combo.
    ''' </summary>
    Private _IO As cIO

    ''' <summary>
    ''' True only while LoadIO refills the combo, so that cmbIOMacc_SelectedIndexChanged skips its
    ''' rebinding.
    ''' </summary>
    Dim InitIO As Boolean = False

    ''' <summary>
    ''' Set by the constructor and invoked to pass this page's caption to the hosting form.
    ''' </summary>
    Private SetMainCaption As DelegateChangeMainCaption
#End Region

#Region "Delegate Methods"
    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        LoadIO()
        ' LoadIO runs first because it guarantees _IO exists and its tables match the current
        ' machine count.
        _IO.CreateIOList()
        Dim cap As String = SetCaptions(Me)
        ' When SetCaptions returns Nothing, the main caption is left unchanged.
        If Not IsNothing(cap) Then
            SetMainCaption.Invoke(cap)
        End If
        Try
            ' Focuses the third column of the first row; if the grid has no rows or too few
            ' columns, the exception is swallowed and entering still succeeds.
            dgIO.CurrentCell = dgIO.Rows(0).Cells(2)
        Catch ex As Exception

        End Try
        Return 0
    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        Dim IdxMacErr As Integer
        Dim Msg As String
        Dim MsgID As Integer

        ' CheckExit returns 0 when every machine passes; otherwise it returns a message number and
        ' sets IdxMacErr to the list index of the machine at fault. For example, 3 reads caption
        ' msgIOExitErr3.
        MsgID = _IO.CheckExit(cmbIOMacc.Items.Count, IdxMacErr)

        If MsgID > 0 Then
            ' The message is the numbered caption followed by the failing machine's description.
            Msg = GetCaption("msgIOExitErr" & Trim(MsgID.ToString))
            Dim rv As DataRowView = CType(cmbIOMacc.Items(IdxMacErr), DataRowView)

            Msg &= rv("Descrizione")
            MsgBox(Msg, MsgBoxStyle.Exclamation)
        End If

        ' Returns 0 when the check passes and the message number otherwise.
        Return MsgID

    End Function

#End Region

#Region "Properties"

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

#Region "UserControl Events"

    Private Sub ucStep10_IO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

#End Region

#Region "Subs and Functions"

    Private Sub LoadIO()
        InitIO = True
        ' Refilling the combo can raise SelectedIndexChanged, which the InitIO guard above makes a
        ' no-op.
        Call FillCombo(cmbIOMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")
        ' The first call builds cIO; later calls keep the object and rebuild its tables for the
        ' current count.
        If IsNothing(_IO) Then
            _IO = New cIO(cmbIOMacc.Items.Count)
        Else
            _IO.CreateTables(CShort(cmbIOMacc.Items.Count))
        End If
        InitIO = False
        ' Needs at least one machine in the list; with none, SelectedItem is Nothing and reading
        ' ID fails. The tables are new, so the grid is bound again even for the same machine.
        Dim rv As DataRowView = CType(cmbIOMacc.SelectedItem, DataRowView)
        _IO.PopulateGrid(dgIO, CInt(rv("ID")), cmbIOMacc.SelectedIndex, True)

    End Sub

    Private Sub cmdIOCarica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIOCarica.Click
        ' Refills the list under the guard and sizes the tables to it, as on entering the page.
        Call LoadIO()
        _IO.CreateIOList()
    End Sub

    Private Sub cmbIOMacc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIOMacc.SelectedIndexChanged
        ' Outside a refill, rebinds the grid for the chosen machine, passing False where load and
        ' cancel pass True.
        If Not InitIO Then
            If IsNothing(_IO) Then
                _IO = New cIO(cmbIOMacc.Items.Count)
            End If
            ' Assumes a machine is selected, or reading ID fails.
            Dim rv As DataRowView = CType(cmbIOMacc.SelectedItem, DataRowView)
            _IO.PopulateGrid(dgIO, CInt(rv("ID")), cmbIOMacc.SelectedIndex, False)
            SetCaptions(Me)
        End If
    End Sub

    Private Sub dgIO_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgIO.DataError
        ' Handling DataError replaces the grid's default error dialog with the exception text.
        MsgBox(e.Exception.Message)

    End Sub

#End Region


#Region "Constructor"

    Public Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)
        InitializeComponent()
        ' The delegate is stored after InitializeComponent, ready for EnterAction.
        SetMainCaption = delChangeCaption
    End Sub

#End Region

    Private Sub dgIO_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgIO.SelectionChanged
        ' Column help changes only for a single selected cell; empty or multiple selections leave
        ' the label as it was.
        If dgIO.SelectedCells.Count = 1 Then
            commonFunc.SetColumnHelp(lblIOHelp_COL, dgIO)
        End If

    End Sub

    Private Sub cmdIOAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIOAnnulla.Click
        ' Expects _IO to exist already; it is created when the page is entered. The combo is not
        ' refilled; edits are discarded, then the list and grid are rebuilt for the current
        ' machine.
        _IO.RejectChanges(cmbIOMacc.Items.Count)
        _IO.CreateIOList()
        Dim rv As DataRowView = CType(cmbIOMacc.SelectedItem, DataRowView)
        _IO.PopulateGrid(dgIO, CInt(rv("ID")), cmbIOMacc.SelectedIndex, True)
        SetCaptions(Me)

    End Sub

End Class
