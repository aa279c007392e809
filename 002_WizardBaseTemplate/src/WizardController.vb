' Drives a step-by-step wizard with two parts. A host form implementing IWizardDialog supplies
' four navigation buttons and a container, and an ordered list of user controls implementing
' IWizardUserControl supplies the steps. SetDialog must run before StartWizard, because it wires
' the button clicks and the form's Closing event to the navigation handlers, and StartWizard needs
' at least one added step. Each move hosts one step at a time in the container, takes the button
' states and caption from it, and calls its EnterAction; moving forward first calls ExitAction,
' and a positive result keeps the user on the page. Every exit goes through CloseWizard, which
' runs the generation and save steps only when reached from Finish.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class WizardController
    ''' <summary>
    ''' Set by CloseWizard; together with _wizardIndex it decides whether StartWizard may run again.
    ''' </summary>
    Dim _complete As Boolean = False
    ''' <summary>
    ''' Index of the step on show; -1 means the wizard has never been started.
    ''' </summary>
    Dim _wizardIndex As Integer = -1
    Dim _wizardDialog As IWizardDialog
    Dim _wizardUserControls As New ArrayList()
    ''' <summary>
    ''' While this is False, closing the form asks for confirmation; CloseWizard sets it so the
    ''' close it triggers passes without a second prompt.
    ''' </summary>
    Dim _allowClose As Boolean = False

    'Accetta un Form e test in ingresso se quest'ultimo implementa l'Interface IWizardDialog
    'e se implementa tutti i metodi previsti dall'Interface.
    Public Sub SetDialog(ByVal dialog As Form)
        ' Every required member is checked before any handler is attached, so a dialog that fails
        ' a check gets no event wiring.
        _wizardDialog = TryCast(dialog, IWizardDialog)
        If (_wizardDialog Is Nothing) Then
            Throw New Exception("Wizard must support IWizardDialog interface")
        End If
        If (_wizardDialog.NavigatePrevious Is Nothing) Then
            Throw New Exception("Wizard Dialogs must have a previous button.")
        End If
        If (_wizardDialog.NavigateNext Is Nothing) Then
            Throw New Exception("Wizard Dialogs must have a next button.")
        End If
        If (_wizardDialog.NavigateFinish Is Nothing) Then
            Throw New Exception("Wizard Dialogs must have a finish button.")
        End If
        If (_wizardDialog.NavigateCancel Is Nothing) Then
            Throw New Exception("Wizard Dialogs must have a cancel button.")
        End If
        If (_wizardDialog.UIRoot Is Nothing) Then
            Throw New Exception("Wizard Dialog must have a  non null UI Container.")
        End If
        AddHandler _wizardDialog.NavigatePrevious.Click, AddressOf Wizard_NavigatePrevious
        AddHandler _wizardDialog.NavigateNext.Click, AddressOf Wizard_NavigateNext
        AddHandler _wizardDialog.NavigateFinish.Click, AddressOf Wizard_NavigateFinish
        AddHandler _wizardDialog.NavigateCancel.Click, AddressOf Wizard_Cancel
        AddHandler dialog.Closing, AddressOf Wizard_Closing
    End Sub

    Public Sub AddUserControl(ByVal ctrl As UserControl)
        Dim wizCtrl As IWizardUserControl = TryCast(ctrl, IWizardUserControl)
        If (wizCtrl Is Nothing) Then
            Throw New Exception("UserControl must implement IWizardUserControl interface.")
        End If
        ' Steps are shown in the order they are added, and this check lets later casts of list
        ' items to IWizardUserControl succeed.
        _wizardUserControls.Add(ctrl)
    End Sub

    Public Sub StartWizard()
        If _wizardUserControls.Count = 0 Then
            Throw New Exception("Must add dialogs to the wizard")
        End If
        ' Restarting is allowed only after CloseWizard has marked the run complete: for example,
        ' index 2 with _complete False throws, while any index after a close resets to 0.
        If _wizardIndex <> -1 AndAlso Not _complete Then
            Throw New Exception("Wizard has already been started")
        End If
        _complete = False
        _allowClose = False
        _wizardIndex = 0
        ' Any exception from hosting the first step or from its EnterAction is discarded, and the
        ' dialog is shown regardless.
        Try
            Dim fc As UserControl = CType(_wizardUserControls(_wizardIndex), UserControl)
            InitUserControl(fc)
            'esegui la startup function della prima pagina utilizzando l'interface
            Dim wizardStep As IWizardUserControl = TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl)
            wizardStep.EnterAction()
        Catch ex As Exception
        End Try
        _wizardDialog.Display = True
    End Sub

    Public Sub InitUserControl(ByVal wizardUserControl As UserControl)
        ' Docking fills the container so each step takes its whole area.
        wizardUserControl.Dock = DockStyle.Fill
        ' If the control doesn't implement the interface, the button states and caption keep their
        ' previous values, but the control is still hosted below.
        Try
            Dim iFc As IWizardUserControl = CType(wizardUserControl, IWizardUserControl)
            _wizardDialog.NavigatePrevious.Enabled = iFc.ShowNavigatePrevious
            _wizardDialog.NavigateNext.Enabled = iFc.ShowNavigateNext
            _wizardDialog.NavigateFinish.Enabled = iFc.ShowNavigateFinish
            _wizardDialog.NavigateCancel.Enabled = iFc.ShowNavigateCancel
            TryCast(_wizardDialog, Form).Text = iFc.StepCaption
        Catch
        End Try
        ' Clearing first leaves exactly one step inside the container.
        _wizardDialog.UIRoot.Controls.Clear()
        _wizardDialog.UIRoot.Controls.Add(wizardUserControl)
    End Sub

    Public Sub Wizard_Closing(Sender As Object, E As CancelEventArgs)
        ' While _allowClose is False, answering No cancels the close; Yes runs CloseWizard with
        ' Cancel, so none of the save steps run.
        If _allowClose = False Then
            If MsgBox(StartClass.GetXmlMessage("Sei sicuro di voler annullare questo Wizard?"), MsgBoxStyle.YesNo, "Wizard OEE") = MsgBoxResult.Yes Then
                CloseWizard()
            Else
                E.Cancel = True
            End If
        End If
    End Sub

    Private Sub CloseWizard(Optional diagResult As DialogResult = DialogResult.Cancel)
        Dim listaDl As List(Of String)
        Dim listaVar As List(Of String)
        Dim listaSin As List(Of String)
        Dim stringaDL As String = ""
        Dim stringaVar As String = ""
        Dim stringaSin As String = ""
        Dim stringaMessaggio As String = ""

        'Controllo se sono state richieste modifiche, in tal caso esequo il SALVATAGGIO delle risorse create
        If diagResult = DialogResult.OK Then
            listaDl = StartClass.Crea_DataLogger()
            listaVar = StartClass.Crea_VariabiliMacchine()

            ' The _SysVar_ entry is added before the summary is built, so it appears among the
            ' listed variables.
            If StartClass.Crea_Variabile_SysVar() Then
                listaVar.Add("_SysVar_")
            End If
            StartClass.SetStartUpCommand()
            StartClass.WriteUpdateVarScript()

            ' creazione riflessi utenti applicazione
            StartClass.CreateUserForDatalogger()

            ' aggiornamento soluzione report
            StartClass.EditReportSolution()

            listaSin = StartClass.CreaSinottico

            ' pubblica reports
            If StartClass.projectSettings.deployReport Then
                ' deploy the report solution onto the specified server
                If Not StartClass.projectSettings.deployExe.Equals("") Then
                    Dim fi As New IO.FileInfo(StartClass.projectSettings.deployExe)
                    If fi.Exists Then
                        ' Standard output is redirected and read to its end, which blocks until
                        ' the deploy program closes its output; any text it printed is then shown
                        ' to the user.
                        Using p As New Process()
                            p.EnableRaisingEvents = False
                            p.StartInfo.FileName = StartClass.projectSettings.deployExe
                            p.StartInfo.Arguments = StartClass.projectSettings.deployExeArguments
                            p.StartInfo.UseShellExecute = False
                            p.StartInfo.RedirectStandardOutput = True

                            p.Start()
                            Dim outputR As String = p.StandardOutput.ReadToEnd()

                            If Not outputR.Equals("") Then
                                MsgBox("Deploy Report message: " & outputR, MsgBoxStyle.OkOnly, "Wizard OEE")
                            End If
                        End Using
                    Else
                        ' The same message is shown whether the configured path points to a
                        ' missing file or is empty.
                        MsgBox(StartClass.GetXmlMessage("File devenv.exe non trovato. Impossibile effettuare la pubblicazione dei Reports! Verificare l'installazione dei servizi SQL Business Intelligence Development Studio"))
                    End If
                Else
                    MsgBox(StartClass.GetXmlMessage("File devenv.exe non trovato. Impossibile effettuare la pubblicazione dei Reports! Verificare l'installazione dei servizi SQL Business Intelligence Development Studio"))
                End If
            End If

            ' Each list becomes one name per line, so {DL1, DL2} gives DL1, newline, DL2, newline;
            ' an empty list gives an empty string and its section is left out of the message.
            For i As Integer = 0 To listaDl.Count - 1
                stringaDL &= listaDl(i) & ControlChars.NewLine
            Next

            For i As Integer = 0 To listaVar.Count - 1
                stringaVar &= listaVar(i) & ControlChars.NewLine
            Next

            If stringaDL <> "" Then
                stringaMessaggio &= StartClass.GetXmlMessage("Sono stati Creati/Modificati i seguenti DataLogger:") & ControlChars.NewLine
                stringaMessaggio &= stringaDL & ControlChars.NewLine
            End If

            If stringaVar <> "" Then
                stringaMessaggio &= StartClass.GetXmlMessage("Sono state Create/Modificate le seguenti Variabili:") & ControlChars.NewLine
                stringaMessaggio &= stringaVar & ControlChars.NewLine
            End If

            For i As Integer = 0 To listaSin.Count - 1
                stringaSin &= listaSin(i) & ControlChars.NewLine
            Next

            If stringaSin <> "" Then
                stringaMessaggio &= StartClass.GetXmlMessage("Sono stati Creati i seguenti Sinottici:") & ControlChars.NewLine
                stringaMessaggio &= stringaSin & ControlChars.NewLine
            End If


            ' The summary box is shown even when all three sections are empty.
            MsgBox(stringaMessaggio, MsgBoxStyle.Information, "Wizard OEE")

            ' Do a DB Bakup
            Dim risposta As String = commonFunc.BackUP_DB()
            ' The text returned by BackUP_DB is shown as is, and only when it is not empty.
            If risposta <> "" Then
                MsgBox(risposta, MsgBoxStyle.OkOnly, "Wizard OEE")
            End If
        End If


        ' Setting DialogResult closes a modally shown form; _allowClose is set first so that
        ' Wizard_Closing lets this close through.
        _wizardDialog.UIRoot.Controls.Clear()
        _complete = True
        _allowClose = True
        TryCast(_wizardDialog, Form).DialogResult = diagResult
    End Sub

    Public Sub Wizard_NavigateNext(ByVal sender As Object, ByVal e As EventArgs)
        ' A positive ExitAction result keeps the user on the current step; zero or a negative
        ' value lets navigation continue.
        Dim ris = (TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl)).ExitAction()
        If ris > 0 Then
            Exit Sub
        End If
        _wizardIndex += 1
        ' Stepping past the last page closes with Cancel: with three steps, Next on index 2 makes
        ' the index 3, equal to Count, and the save steps are skipped.
        If _wizardIndex = _wizardUserControls.Count Then
            CloseWizard()
        Else
            ' Failures while hosting or entering the next step are reported, but by then the index
            ' has already advanced.
            Try

                Dim fc As UserControl = CType(_wizardUserControls(_wizardIndex), UserControl)
                InitUserControl(fc)
                Dim wizardStep As IWizardUserControl = TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl)
                wizardStep.EnterAction()
            Catch ex As Exception
                MsgBox(StartClass.GetXmlMessage("Eccezione: ") & ex.Message)
            End Try
        End If
    End Sub

    Public Sub Wizard_NavigatePrevious(ByVal sender As Object, ByVal e As EventArgs)
        If _wizardIndex > 0 Then
            Try
                ' The previous step is hosted before the index is decremented, so if hosting
                ' throws, the error is discarded and the index stays put; ExitAction is never
                ' called, so the current step can't block moving back.
                Dim fc As UserControl = CType(_wizardUserControls(_wizardIndex - 1), UserControl)
                InitUserControl(fc)
                _wizardIndex -= 1
                'esegui la startup function della pagina utilizzando l'interface
                Dim wizardStep As IWizardUserControl = TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl)
                wizardStep.EnterAction()
            Catch
            End Try
        End If
    End Sub

    Public Sub Wizard_NavigateFinish(ByVal sender As Object, ByVal e As EventArgs)
        Dim ris As Integer
        ' ExitAction runs here and again before closing, and OK is used only when the second
        ' result is 0. If the second call throws, a message is shown and ris stays 0, so the
        ' wizard still closes with OK.
        If (TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl)).ExitAction() > 0 Then
            Exit Sub
        End If

        If _wizardIndex < _wizardUserControls.Count Then
            Try
                ris = TryCast(_wizardUserControls(_wizardIndex), IWizardUserControl).ExitAction
            Catch ex As Exception
                MsgBox(StartClass.GetXmlMessage("Wizard_NavigateFinish() -> eccezione: ") & ex.Message, MsgBoxStyle.Exclamation, "Wizard OEE")
            End Try
            If ris = 0 Then
                CloseWizard(DialogResult.OK)
            End If
        Else
            MsgBox("DEBUG: Wizard_NavigateFinish() : indice fuori range!", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
    End Sub

    Public Sub Wizard_Cancel(ByVal sender As Object, ByVal e As EventArgs)
        ' Yes closes through CloseWizard with Cancel, which also sets _allowClose so the resulting
        ' form close doesn't prompt again.
        If MsgBox(StartClass.GetXmlMessage("Sei sicuro di voler annullare questo Wizard?"), MsgBoxStyle.YesNo, "Wizard OEE") = MsgBoxResult.Yes Then
            CloseWizard()
        End If
    End Sub

    ''' <summary>
    ''' True once CloseWizard has run, whether through Cancel, Finish or Next past the last step.
    ''' </summary>
    Public ReadOnly Property Complete() As Boolean
        Get
            Return _complete
        End Get
    End Property

    ''' <summary>
    ''' Returns the controller's own list, so changes made through it alter the steps the wizard
    ''' navigates without passing AddUserControl's interface check.
    ''' </summary>
    Public ReadOnly Property UserControls() As ArrayList
        Get
            Return _wizardUserControls
        End Get
    End Property

    Public ReadOnly Property WizardDialog() As IWizardDialog
        Get
            Return _wizardDialog
        End Get
    End Property
End Class
