''' <summary>
''' Wizard step that reports fixed settings through IWizardUserControl: description STEP3, with
''' Cancel, Finish and Previous shown and Next hidden. The host passes two delegates at
''' construction, and the buttons drive them. Button1 and Button2 enable and disable Next, Button4
''' and Button3 enable and disable Finish, and Button5 sets the main caption to a text with the
''' current date and time. The delegates are invoked without a Nothing check, so both must be
''' supplied before any button is clicked. EnterAction and ExitAction have empty bodies and so
''' return 0.
''' </summary>
Public Class ucStep3
    Implements IWizardUserControl
    Private SetNavigationButtons As DelegateEnableBtn
    Private SetMainCaption As DelegateChangeMainCaption

#Region " IWizardUserControl Requirement"
    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction

    End Function
    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction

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

    Private Sub ucStep3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#Region " Property Declaration"
    Private _description As String = "STEP3"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = True
    Private _ShowNavigateNext As Boolean = False
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "captionStep3"
#End Region

    Public Sub New(delEnable As DelegateEnableBtn, delChangeCaption As DelegateChangeMainCaption)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.SetNavigationButtons = delEnable
        Me.SetMainCaption = delChangeCaption
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.SetNavigationButtons.Invoke(True, NavigationButtons.NextButton)
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.SetNavigationButtons.Invoke(False, NavigationButtons.NextButton)
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Me.SetNavigationButtons.Invoke(False, NavigationButtons.FinishButton)
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Me.SetNavigationButtons.Invoke(True, NavigationButtons.FinishButton)
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Me.SetMainCaption.Invoke("Prova ora = " & Now)
    End Sub
End Class
