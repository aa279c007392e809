' Skeleton wizard step that implements IWizardUserControl by returning constant private fields.
' Its parameterless constructor takes no host delegates, so as written it cannot change the host's
' buttons or caption. A new step can start from it by giving the fields its own values and filling
' EnterAction and ExitAction.
Option Explicit On

Public Class ucStepTemplate
    Implements IWizardUserControl

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

#Region " Property Declaration"
    ''' <summary>
    ''' Returned unchanged by the matching properties; these defaults show Cancel, Finish and
    ''' Previous and hide Next.
    ''' </summary>
    Private _description As String = "ucStepTemplate"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = True
    Private _ShowNavigateNext As Boolean = False
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "caption_ucStepTemplate"

#End Region

#Region " IWizardUserControl Requirement"
    ''' <summary>
    ''' Empty body, so it returns 0, the default value of an Integer function in Visual Basic;
    ''' ExitAction below behaves the same.
    ''' </summary>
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

    Private Sub ucStepTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
