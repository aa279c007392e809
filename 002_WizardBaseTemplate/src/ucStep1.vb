' Wizard step that picks the project file, checks it and records its settings in the shared
' StartClass.projectSettings. The text box holds the working value: Load and EnterAction fill it
' from StartClass.projectName, the browse button replaces both, and ExitAction reads it back.
' ProgettoValido is the one check; it parses the file as XML and, on success, writes the ODBC
' plugin, data path, name and realtime database path into projectSettings, so even the check run
' on entry overwrites that state. ExitAction returns 0 after storing the file and building the
' variable list, or 1 after a warning with the box reset to the selection prompt.
Imports System.IO
Imports System.Xml

Public Class ucStep1
    Inherits UserControl
    Implements IWizardUserControl

    ''' <summary>
    ''' Fixed values served by the interface properties below: this step shows Cancel and Next, and
    ''' hides Finish and Previous.
    ''' </summary>
    Private _description As String = "STEP1"
    Private _ShowNavigateCancel As Boolean = True
    Private _ShowNavigateFinish As Boolean = False
    Private _ShowNavigateNext As Boolean = True
    Private _ShowNavigatePrevious As Boolean = False
    Private _StepCaption As String = "Seleziona Progetto Movicon"
    Dim count As Integer = 0

    ''' <summary>
    ''' Host callbacks received in the constructor; EnterAction uses SetMainCaption to set the main
    ''' caption.
    ''' </summary>
    Private SetNavigationButtons As DelegateEnableBtn
    Private SetMainCaption As DelegateChangeMainCaption

    Public Function EnterAction() As Integer Implements IWizardUserControl.EnterAction
        SetMainCaption.Invoke(StartClass.GetXmlMessage("STEP1_Caption"))
        Dim file As FileInfo = New FileInfo(StartClass.projectName)
        If (file.Exists) Then
            ' qui è necessario verificare che sia un progetto valido
            If (ProgettoValido(file)) Then
                TextBox1.Text = file.FullName
            Else
                TextBox1.Text = StartClass.c_selezProgetto
            End If
        Else
            TextBox1.Text = StartClass.c_selezProgetto
        End If
        ' Write back so StartClass.projectName holds either a path that passed the check or the
        ' prompt text, never a path that failed it.
        StartClass.projectName = TextBox1.Text
        Return 0
    End Function

    Public Function ExitAction() As Integer Implements IWizardUserControl.ExitAction
        Dim file As FileInfo = New FileInfo(TextBox1.Text)
        If file.Exists Then
            If ProgettoValido(file) Then
                ' Reached only when the file exists and passed ProgettoValido, which has just
                ' refreshed the other projectSettings fields from it.
                StartClass.projectSettings.ProjectFileInfoObj = file
                ' qui dovrò compilare una lista delle variabili
                ' che poi servirà quando andro a esplodere 
                ' l'OEE in un progetto.
                ' contenente:
                ' - TAG
                ' - Nome_OEE
                ' - Codice_Metrica
                StartClass.CompilaListaVariabili()
                Return 0
            Else
                ' The file exists but failed the check, so the message shown is c_progettoCriptato
                ' rather than the missing-file one.
                MsgBox(StartClass.c_progettoCriptato, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Wizard OEE")
                TextBox1.Text = StartClass.c_selezProgetto
                Return 1
            End If
        Else
            MsgBox(StartClass.c_progettoInesistente, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Wizard OEE")
            TextBox1.Text = StartClass.c_selezProgetto
            Return 1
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

    ''' <summary>
    ''' Accepts the file only if it loads as XML and has at least one ProjectSettings/Build node. A
    ''' load error, or a missing ProjectExecution or ProjectPaths element (TryCast yields Nothing,
    ''' so GetAttribute throws), lands in the Catch and gives False, possibly after some
    ''' projectSettings fields were already set.
    ''' </summary>
    Private Function ProgettoValido(ByVal prjFile As FileInfo) As Boolean
        Dim docprj As New XmlDocument
        Dim NodeElem As XmlElement
        Dim nodeList As XmlNodeList

        Try
            docprj.Load(prjFile.FullName)

            nodeList = docprj.SelectNodes("ProjectSettings/Build")
            If (nodeList.Count > 0) Then
                NodeElem = TryCast(docprj.SelectSingleNode("ProjectSettings/ProjectExecution"), XmlElement)
                StartClass.projectSettings.DefaultOdbcPlugin = NodeElem.GetAttribute("DefaultODBCPlugin")
                NodeElem = TryCast(docprj.SelectSingleNode("ProjectSettings/ProjectPaths"), XmlElement)
                StartClass.projectSettings.ProjectDataPath = NodeElem.GetAttribute("Data")
                ' Strip the extension: for Plant.abc, Name length 9 minus Extension length 4 gives
                ' Substring(0, 5) = Plant; with no extension the whole name is kept.
                StartClass.projectSettings.ProjectName = prjFile.Name.Substring(0, prjFile.Name.Length - prjFile.Extension.Length)
                ' The realtime database is looked for beside the project file, e.g. C:\P\Plant.abc
                ' gives C:\P\Plant.movrealtimedb.
                StartClass.projectSettings.ProjectRealtimedb_fullname = Path.Combine(prjFile.DirectoryName, StartClass.projectSettings.ProjectName & ".movrealtimedb")
                StartClass.projectSettings.validProjectFullName = prjFile.FullName
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub ucStep1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = StartClass.projectName
        Label2.Text = StartClass.GetXmlMessage("File Progetto:")
    End Sub

    Private Sub btnSelectProject_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectProject.Click
        ' Start the dialog in the current project's folder when that file exists; otherwise clear
        ' both so the dialog falls back to its own default.
        Dim file As New FileInfo(StartClass.projectName)

        If file.Exists Then
            OpenFileDialog1.InitialDirectory = file.DirectoryName
            OpenFileDialog1.FileName = file.Name
        Else
            OpenFileDialog1.InitialDirectory = ""
            OpenFileDialog1.FileName = ""
        End If
        ' Cancel or an empty name leaves both the box and StartClass.projectName unchanged.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK AndAlso OpenFileDialog1.FileName <> "" Then
            TextBox1.Text = OpenFileDialog1.FileName
            StartClass.projectName = TextBox1.Text
        End If
    End Sub

    Public Sub New(ByVal delEnable As DelegateEnableBtn, ByVal delChangeCaption As DelegateChangeMainCaption)
        InitializeComponent()
        SetNavigationButtons = delEnable
        SetMainCaption = delChangeCaption
    End Sub
End Class
