Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

#Region "Interfacce di Dialog e di user control"

''' <summary>
''' Interfaccia che espone i quattro pulsanti di navigazione (prossimo, precendete, approva, annulla)
''' piu' il pannello principale del dialog nel quale verranno caricati i vari UserControl
''' </summary>
Public Interface IWizardDialog

    ''' <summary>
    ''' Pulsante per  ritornare all'UserControl precedente
    ''' </summary>
    ReadOnly Property NavigatePrevious() As Control

    ''' <summary>
    ''' Pulsante per passare all'UserControl successivo
    ''' </summary>
    ReadOnly Property NavigateNext() As Control

    ''' <summary>
    ''' Pulsante finish per chiusura wizard, validando cio' che è stato fatto
    ''' </summary>
    ReadOnly Property NavigateFinish() As Control

    ''' <summary>
    ''' Pulsante per chiusura wizard, senza validare nulla
    ''' </summary>
    ReadOnly Property NavigateCancel() As Control

    ''' <summary>
    ''' Pannello principale della Dialog 
    ''' </summary>
    ReadOnly Property UIRoot() As Control

    ''' <summary>
    ''' Apertura o chiusura del wizard
    ''' </summary>
    Property Display() As Boolean

End Interface

''' <summary>
''' Interfaccia che espone alcune proprieta' che permettono al Dialog Contenitore di gestire i comportamenti per ogni step del Wizard
''' </summary>
Public Interface IWizardUserControl

    ''' <summary>
    ''' Compare il pulsante per ritornare all'UserControl precedente
    ''' </summary>
    ReadOnly Property ShowNavigatePrevious() As Boolean

    ''' <summary>
    ''' Compare il pulsante per passare all'UserControl successivo
    ''' </summary>
    ReadOnly Property ShowNavigateNext() As Boolean

    ''' <summary>
    ''' Compare il pulsante finish per chiusura wizard, validando cio' che è stato fatto
    ''' </summary>
    ReadOnly Property ShowNavigateFinish() As Boolean

    ''' <summary>
    ''' Compare il pulsante per chiusura wizard, senza validare nulla
    ''' </summary>
    ReadOnly Property ShowNavigateCancel() As Boolean

    ''' <summary>
    ''' Descrive lo step del wizard 
    ''' </summary>
    ReadOnly Property Description() As String

    ''' <summary>
    ''' Descrizione dello step di avanzamento
    ''' </summary>
    ReadOnly Property StepCaption() As String

    ''' <summary>
    ''' Azione da eseguire alla comparsa del control 
    ''' </summary>
    Function EnterAction() As Integer

    ''' <summary>
    ''' Azione da eseguire quando si esce dal corrente UserControl
    ''' </summary>
    Function ExitAction() As Integer

End Interface
#End Region

Partial Public Class WizardFormBase
    Inherits System.Windows.Forms.Form
    Implements IWizardDialog

    Private _title As String = String.Empty

    'Delegate per la gestione della abilitazione e disabilitazione dei bottoni del wizard
    Public myDelegateEnableBtn As DelegateEnableBtn
    Public myDelegateChangeMainCaption As DelegateChangeMainCaption

    Private Sub ChangeMainCaption(ByVal txt As String)
        Me.Text = txt
    End Sub

    'Abilitazione o disabilitazione dei bottoni in base al valore impostato
    Private Sub EnableBtn(ByVal val As Boolean, ByVal btn As Enumerations.NavigationButtons)
        ' There is no Case Else, so a NavigationButtons value not listed here is ignored
        ' without error.
        Select Case btn
            Case Enumerations.NavigationButtons.NextButton
                RadBtn_Next.Enabled = val
            Case Enumerations.NavigationButtons.PreviousButton
                RadBtn_Previous.Enabled = val
            Case Enumerations.NavigationButtons.CancelButton
                RadBtn_Cancel.Enabled = val
            Case Enumerations.NavigationButtons.FinishButton
                RadBtn_Finish.Enabled = val
        End Select
    End Sub

    Public Sub New(ByVal title As String)
        MyBase.New()
        Me._title = title

        InitializeComponent()

        'Inizializzazione dei due delegate che verranno utilizzati nei control per eseguire l'update della ui
        Me.myDelegateEnableBtn = New DelegateEnableBtn(AddressOf EnableBtn)
        Me.myDelegateChangeMainCaption = New DelegateChangeMainCaption(AddressOf ChangeMainCaption)

    End Sub

#Region "Proprieta' della Interfaccia IWizardDialog"

    ''' <summary>
    ''' Pulsante per chiusura wizard, senza validare nulla
    ''' </summary>
    Public ReadOnly Property NavigateCancel() As Control Implements IWizardDialog.NavigateCancel
        Get
            Return RadBtn_Cancel
        End Get
    End Property

    ''' <summary>
    ''' Pulsante finish per chiusura wizard, validando cio' che è stato fatto
    ''' </summary>
    Public ReadOnly Property NavigateFinish() As Control Implements IWizardDialog.NavigateFinish
        Get
            Return RadBtn_Finish
        End Get
    End Property

    ''' <summary>
    ''' Pulsante per passare all'UserControl successivo
    ''' </summary>
    Public ReadOnly Property NavigateNext() As Control Implements IWizardDialog.NavigateNext
        Get
            Return RadBtn_Next
        End Get
    End Property

    ''' <summary>
    ''' Pulsante per  ritornare all'UserControl precedente
    ''' </summary>
    Public ReadOnly Property NavigatePrevious() As Control Implements IWizardDialog.NavigatePrevious
        Get
            Return RadBtn_Previous
        End Get
    End Property

    ''' <summary>
    ''' Apertura o chiusura del wizard
    ''' </summary>
    Public Property Display() As Boolean Implements IWizardDialog.Display
        Set(ByVal value As Boolean)
            If value = True Then
                ' ShowDialog is modal, so setting Display to True blocks until the wizard
                ' closes. Setting it to False does nothing, so it cannot be used to close the
                ' form.
                MyBase.ShowDialog()
            End If
        End Set
        Get
            ' This reads Visible rather than tracking the setter, so it is True only while the
            ' form is actually shown.
            Return MyBase.Visible
        End Get
    End Property

    ''' <summary>
    ''' Pannello principale della Dialog
    ''' </summary>
    Public ReadOnly Property UIRoot() As Control Implements IWizardDialog.UIRoot
        Get
            Return Me.mainPanel
        End Get
    End Property

#End Region

    ''' <summary>
    ''' These captions replace the button texts that the designer resources applied in
    ''' InitializeComponent.
    ''' </summary>
    Private Sub WizardFormBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadBtn_Cancel.Text = StartClass.GetXmlMessage("Annulla")
        RadBtn_Finish.Text = StartClass.GetXmlMessage("Fine")
        RadBtn_Next.Text = StartClass.GetXmlMessage("Prossimo")
        RadBtn_Previous.Text = StartClass.GetXmlMessage("Precedente")

    End Sub

    'Gestione della apertura del file di help 
    Private Sub RadBtn_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadBtn_Help.Click
        Try
            ' The path is the application folder, then the folder named by the "OeeResources"
            ' message, then the PDF. For example, with C:\App and Res it becomes
            ' C:\App\Res\Fenvedor.pdf.
            Dim fileInf As New FileInfo(Path.Combine(My.Application.Info.DirectoryPath, StartClass.GetXmlMessage("OeeResources") & Path.DirectorySeparatorChar & "Fenvedor.pdf"))
            If fileInf.Exists Then
                ' Starting a PDF path relies on the .NET Framework default of UseShellExecute
                ' = True, so the file opens in the viewer associated with PDFs.
                Dim p As New Process()
                p.StartInfo.FileName = fileInf.FullName
                p.StartInfo.CreateNoWindow = True
                p.Start()
                p.Dispose()
            Else
                ' Showing the full path tells the user exactly where the manual was looked
                ' for.
                MessageBox.Show(fileInf.FullName & " not found!")
            End If
        Catch ex As Exception
            ' Any failure, such as no program being associated with PDFs, is reported in a
            ' message box instead of propagating out of the click handler.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' The signatures must stay in step with ChangeMainCaption and EnableBtn, which the constructor
''' binds to these delegates.
''' </summary>
Public Delegate Sub DelegateChangeMainCaption(ByVal val As String)
Public Delegate Sub DelegateEnableBtn(ByVal val As Boolean, ByVal btn As Enumerations.NavigationButtons)
