''' <summary>
''' Wizard step that asks which synoptic to create and whether to deploy the report, writing both
''' choices straight into StartClass.projectSettings. Load resets tipoSinottico to 0 and sets the
''' radio texts; each radio handler writes 1, 2 or 3 when its button becomes checked, and the check
''' box mirrors deployReport. ExitAction returns 1 with a warning while tipoSinottico is still 0, so
''' a choice must be made before leaving; otherwise it returns 0. The step shows Cancel, Previous
''' and Finish but not Next.
''' </summary>
Public Class ucStep11
    Implements IWizardUserControl

    Private _description As String = "STEP1: Seleziona Sinottico"
    Private _ShowNavigateCancel As Boolean = True
    ''' <summary>
    ''' Finish shown and Next hidden, so moving forward from here goes through Finish.
    ''' </summary>
    Private _ShowNavigateFinish As Boolean = True
    Private _ShowNavigateNext As Boolean = False
    Private _ShowNavigatePrevious As Boolean = True
    Private _StepCaption As String = "Seleziona Sinottico"

    Private SetNavigationButtons As DelegateEnableBtn
    Private SetMainCaption As DelegateChangeMainCaption

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        ' per ora mi serve solo come comando di aggiorna titolo
        SetMainCaption.Invoke(StartClass.GetXmlMessage("STEP11_Caption"))
        Return 0
    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        ' 0 is the value set on Load and is never written by a radio handler, so it means no
        ' synoptic type has been chosen yet.
        If StartClass.projectSettings.tipoSinottico = 0 Then
            MsgBox(StartClass.GetXmlMessage("E' necessario selezionare un tipo di sinottico per proseguire!"), vbExclamation, "Wizard OEE")
            Return 1
        Else
            Return 0
        End If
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
            StepCaption = _StepCaption
        End Get
    End Property

    Private Sub ucStep11_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Reset on Load so a value left from an earlier pass does not count as a choice; the radio
        ' texts come from GetXmlMessage keyed by the default strings.
        StartClass.projectSettings.tipoSinottico = 0
        RadioButton1.Text = StartClass.GetXmlMessage("Non creare sinottico")
        RadioButton2.Text = StartClass.GetXmlMessage("Crea sinottico default 16:9")
        RadioButton3.Text = StartClass.GetXmlMessage("Crea sinottico default  4:3")
    End Sub

    ''' <summary>
    ''' Keeps the host callbacks; EnterAction uses SetMainCaption to update the main caption for
    ''' this step.
    ''' </summary>
    Public Sub New(ByVal delEnable As DelegateEnableBtn, ByVal delChangeCaption As DelegateChangeMainCaption)
        InitializeComponent()
        SetNavigationButtons = delEnable
        SetMainCaption = delChangeCaption
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.NextButton)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        SetNavigationButtons.Invoke(False, Enumerations.NavigationButtons.NextButton)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)
        SetNavigationButtons.Invoke(False, Enumerations.NavigationButtons.FinishButton)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
        SetNavigationButtons.Invoke(True, Enumerations.NavigationButtons.FinishButton)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs)
        SetMainCaption.Invoke("Prova ora = " & Now())
    End Sub

    ''' <summary>
    ''' Value codes follow the buttons: RadioButton1 gives 1, RadioButton2 gives 2, RadioButton3
    ''' gives 3, matching the labels set on Load.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)

        If rb Is Nothing Then
            MessageBox.Show("Sender is not a RadioButton")
            Return
        End If

        ' CheckedChanged fires both for the button being cleared and for the one being set; only
        ' the set one writes, so tipoSinottico follows the current selection.
        If rb.Checked Then
            StartClass.projectSettings.tipoSinottico = 1
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)

        If rb Is Nothing Then
            MessageBox.Show("Sender is not a RadioButton")
            Return
        End If

        If rb.Checked Then
            StartClass.projectSettings.tipoSinottico = 2
        End If
    End Sub

    Private Sub CheckBoxDeplyReport_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxDeplyReport.CheckedChanged
        Dim cb As CheckBox = TryCast(sender, CheckBox)

        If cb Is Nothing Then
            MessageBox.Show("Sender is not a CheckBox")
            Return
        End If

        ' deployReport follows the box in both directions, so unchecking clears it again; Load
        ' does not touch it, so it keeps its earlier value until the box changes.
        If cb.Checked Then
            StartClass.projectSettings.deployReport = True
        Else
            StartClass.projectSettings.deployReport = False
        End If

    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton3.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)

        If rb Is Nothing Then
            MessageBox.Show("Sender is not a RadioButton")
            Return
        End If

        If rb.Checked Then
            StartClass.projectSettings.tipoSinottico = 3
        End If
    End Sub
End Class
