Imports System.Windows.Forms
Imports System.Data


Public Class ucStep8_ALM
    Implements IWizardUserControl

#Region " Properties & local private Variables "

    Private _description As String = "ucStepTemplate"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Allarmi"

    Private _ALM As New cAllarmi

    Private SetMainCaption As DelegateChangeMainCaption

#End Region

#Region " Public Methods "

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        LoadALM()
        Dim MainCaption As String = commonFunc.SetCaptions(Me)
        ' When SetCaptions returns Nothing, the main caption is left unchanged.
        If Not IsNothing(MainCaption) Then SetMainCaption.Invoke(MainCaption)


        'Seleziona la prima Cella durante la fase di caricamento
        Try
            ' With no rows or fewer than three columns this throws, and the step still returns 0
            ' with no current cell.
            dgAllarmi.CurrentCell = dgAllarmi.Rows(0).Cells(2)
        Catch ex As Exception

        End Try

        Return 0
    End Function

    

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        Dim ret As Integer
        Dim mrt As MsgBoxResult
        Dim Msg As String

        ' Each code CheckExit can return needs its own caption, including 0, which is fetched but
        ' never shown. For example, 3 reads "msgALMExitErr3".
        ret = _ALM.CheckExit(cmbAllarmiMacc.Items.Count)
        'Recuperare il messaggio da visualizzare, per tutti i casi possibili:
        Msg = commonFunc.GetCaption("msgALMExitErr" & Trim(ret.ToString))


        ' Codes 1 and 3 become 0 only if the user answers Yes. Code 2 is always returned as is,
        ' and any other code passes through unchanged.
        Select Case ret
            Case 1  'Ci sono delle macchine senza allarmi; chiedere se proseguire senza allarmi
                mrt = MsgBox(Msg, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo)
                If mrt = MsgBoxResult.Yes Then
                    ret = 0 'Si vuole proseguire comunque.
                End If

            Case 2  'La macchina selezionata non ha allarmi; chiedere di aggiungere le descrizioni degli allarmi

                MsgBox(Msg, MsgBoxStyle.Exclamation)
            Case 3  'La macchina selezionata non ha origine principale
                mrt = MsgBox(Msg, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo)
                If mrt = MsgBoxResult.Yes Then
                    ret = 0
                End If

        End Select

        Return ret
    End Function

#End Region

#Region " Properties (Read-Only) "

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

#Region " Event Handlers "

    Private Sub ucStep8_ALM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

#End Region

#Region " Private Helper Methods "

    Private Sub LoadALM()

        commonFunc.FillCombo(cmbAllarmiMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")

    End Sub
#End Region

#Region " Controlli Allarmi"

#Region " Gestione Allarmi "

    Private Sub cmdCaricaAllarmi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCaricaAllarmi.Click
        commonFunc.FillCombo(cmbAllarmiMacc, "tPrRisorsa", "Descrizione", "ID", "Macchina")
    End Sub

    Private Sub cmdSalvaAllarmi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalvaAllarmi.Click
        _ALM.SaveChanges()
    End Sub

    Private Sub cmdAnnullaAllarmi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnullaAllarmi.Click
        _ALM.RejectChanges()
    End Sub

#End Region


#End Region


    Private Sub cmdDuplicaAllarme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDuplicaAllarme.Click
        ' Duplica la riga precedentemente selezionata.
        Dim ret As String

        ret = _ALM.CloneRow(dgAllarmi)
        ' An empty string from CloneRow means the row was duplicated. Any other text is the
        ' message to show.
        If ret <> "" Then
            MsgBox(ret, MsgBoxStyle.Exclamation, commonFunc.GetCaption("msgAttenzione"))
        End If
    End Sub

    Private Sub cmbAllarmiMacc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAllarmiMacc.SelectedIndexChanged
        Dim drv As DataRowView

        ' Pending edits for the previous machine are saved before the grid switches, so changing
        ' machine never discards them. Undo only works before the switch.
        If Not _ALM.Saved Then _ALM.SaveChanges()

        ' The combo items must be DataRowViews with an "ID" column, as FillCombo binds them.
        drv = CType(cmbAllarmiMacc.SelectedItem, DataRowView)
        _ALM.PopulateGrid(dgAllarmi, CType(drv("ID"), Integer))       'dgAllarmi senza boundfield si comporta in modo errato. Vedi post qui: http://stackoverflow.com/questions/2462279/resolve-index-and-count-must-refer-to-a-location-within-the-string-cast-to-int
        commonFunc.SetCaptions(Me)
    End Sub

    Private Sub dgAllarmi_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgAllarmi.CellBeginEdit
        EndListEditOnMono(dgAllarmi)
        With CType(dgAllarmi.DataSource, DataTable)
            ' Duplica filters the table's view while it numbers the copy: Mono would open the current
            ' cell on each filtered row and write its value into the next row shown there.
            If OnMono AndAlso .DefaultView.RowFilter <> "" Then e.Cancel = True
            ' Existing rows lock columns 2 and 4, the machine ID and the alarm ID. Rows added
            ' since the last save, and the grid's new-row line (index equal to Rows.Count), stay
            ' editable in every column. The row is the one the grid shows, in any sort order.
            If .Rows.Count > e.RowIndex AndAlso CType(dgAllarmi.Rows(e.RowIndex).DataBoundItem, DataRowView).Row.RowState <> DataRowState.Added Then
                Select Case e.ColumnIndex
#Region "che bisogno c'è?"
                    Case 2      'La macchinaID non si deve cambiare se la riga è già esistente nella tabella.
                        e.Cancel = True
                    Case 4      'L'allarmeID non si deve cambiare se la riga è già esistente nella tabella.
                        e.Cancel = True
#End Region
                End Select
            End If
        End With
    End Sub


    Private Sub dgAllarmi_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgAllarmi.CellEndEdit
    End Sub

    Private Sub dgAllarmi_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgAllarmi.DataError
        Dim msg As String

        If TypeOf e.Exception Is Data.NoNullAllowedException Then
            msg = commonFunc.GetCaption("msgErrCampiVuoti")
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
        If TypeOf e.Exception Is ConstraintException Then
            ' The caption key follows the column index, so a constraint error in column 4 reads
            ' "msgALMDataErr4". Other exception types leave e.Cancel untouched.
            msg = commonFunc.GetCaption("msgALMDataErr" & Trim(e.ColumnIndex.ToString))
            MsgBox(msg, MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
        DropRefusedEditOnMono(dgAllarmi, e.Cancel)
    End Sub

    Public Sub New(ByVal delChangeCaption As DelegateChangeMainCaption)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetMainCaption = delChangeCaption

    End Sub

    Private Sub dgAllarmi_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgAllarmi.SelectionChanged
        ' The column help updates only when exactly one cell is selected.
        If dgAllarmi.SelectedCells.Count = 1 Then commonFunc.SetColumnHelp(lblALMHelp_COL, dgAllarmi)
    End Sub
End Class
