' A tray-resident form that repeatedly checks a product licence against a database and shows the
' result. Load picks the connection string and starts timerAggDBKEY. Each tick opens the
' connection, localises the captions, reads the licence status and shows the matching label. When
' the licence is anything but valid, it starts a one-time 120-minute demo countdown that ends the
' program. It also ends the program when no process named with the "movicon" prefix is running,
' unless it was started without arguments.
Imports Licensing.cLicenza
Public Class fLicenzaRuntime
    ''' <summary>
    ''' Polling period in seconds, applied only after a fully successful tick (30 * 1000 = 30000
    ''' ms).
    ''' </summary>
    Private Const SEC_AGG_LICENZA_DB As Integer = 30
    ''' <summary>
    ''' Countdown shown to the user; the timDemoMode interval of 7200000 ms is the same 120 minutes
    ''' written separately, so both must change together.
    ''' </summary>
    Private Const MIN_DEMO_MODE As Integer = 120

    Private Lic As New Licensing.cLicenza
    Private ConnStr As String
    Private DemoModeStartTime As Date
    ''' <summary>
    ''' Set only when no command-line argument is given; it exempts the form from the movicon
    ''' process check.
    ''' </summary>
    Private StandAloneRunning As Boolean = False

    Private xMsg As New Xml.XmlDocument
    ''' <summary>
    ''' False when OeeMessages.xml is missing, so GetXmlMessage returns its key unchanged.
    ''' </summary>
    Private xMsgOk As Boolean

    Private Sub cmdSetLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetLicense.Click
        dlgLicenza.tmpLic = Lic
        dlgLicenza.ShowDialog()
        dlgLicenza.Dispose()
    End Sub

    Private Sub cmdInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInfo.Click
        dlgInfoLic.info = Lic
        dlgInfoLic.ShowDialog()
    End Sub

    Private Sub cmdGetHWKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetHWKey.Click
        dlgHWKEY.txtHWKEY.Text = Lic.GetHardwareKEY
        dlgHWKEY.Text = Lic.SetCaptionsForm(dlgHWKEY)
        dlgHWKEY.ShowDialog()
    End Sub

    Private Sub fLicenzaRuntime_FormClosing( _
ByVal sender As Object, _
ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles _
Me.FormClosing

        ' If the closing action is not Windows or Task Mgr, 
        ' cancel the close procedure.
        If e.CloseReason <> CloseReason.WindowsShutDown And _
            e.CloseReason <> CloseReason.TaskManagerClosing Then
            ' User closes (X, Alt+F4) are refused, so the form normally stops only through the End
            ' statements in the timer handlers.
            e.Cancel = True
        End If
    End Sub

    Private Sub fLicenzaRuntime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        timerAggDBKEY.Enabled = True

        If My.Application.CommandLineArgs.Count > 0 Then
            ' The whole first argument is taken as the connection string.
            ConnStr = My.Application.CommandLineArgs.Item(0)
        Else
            StandAloneRunning = True
            ConnStr = My.Settings.ConnString
        End If

        NotifyIcon1.Visible = True
        NotifyIcon1.Text = "FenveDor Runtime"
    End Sub

    Private Sub timerAggDBKEY_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerAggDBKEY.Tick
        ' The timer is stopped while the tick works so a slow database call cannot overlap the
        ' next tick; every exit path re-enables it.
        timerAggDBKEY.Enabled = False

        Try
            ' Apre la connessione e attiva il controllo della licenza
            Lic.OpenConnection(ConnStr)
            Lic.ImpostaLinguadaDB("trk2")
            Me.Text = Lic.SetCaptionsForm(Me)

            NotifyIcon1.Text = Me.Text

            ' Se non ci sono errori di connessione, nasconde il pannello errore
            panErroreDB.Visible = False
            panStato.Visible = True
            cmdGetHWKey.Visible = True
            cmdInfo.Visible = True
            cmdSetLicense.Visible = True

        Catch ex As Exception
            panErroreDB.Visible = True
            panStato.Visible = False
            cmdGetHWKey.Visible = False
            cmdInfo.Visible = False
            cmdSetLicense.Visible = False

            ' Retries at the timer's current interval, which becomes 30 s only after the first
            ' fully successful tick.
            timerAggDBKEY.Enabled = True
            Exit Sub
        End Try

        Try
            Lic.CheckLicenseAlwaysWrite(True)

            lblNonPresente.Visible = False
            lblScaduta.Visible = False
            lblValida.Visible = False
            lblNumOEE.Visible = False
            lblNumStati.Visible = False
            lblNoMovicon.Visible = False
            lblNonValida.Visible = False

            Select Case Lic.CheckLicenseStatus
                ' cmdInfo is enabled for valid, expired, out-of-OEE and out-of-states results, and
                ' disabled otherwise.
                Case enCheckLicResult.crValid
                    cmdInfo.Enabled = True
                    lblValida.Visible = True
                Case enCheckLicResult.crExpired
                    cmdInfo.Enabled = True
                    lblScaduta.Visible = True
                Case enCheckLicResult.crNoMovicon
                    cmdInfo.Enabled = False
                    lblNoMovicon.Visible = True
                Case enCheckLicResult.crNotPresent
                    cmdInfo.Enabled = False
                    lblNonPresente.Visible = True
                Case enCheckLicResult.crNotValid
                    cmdInfo.Enabled = False
                    lblNonValida.Visible = True

                Case enCheckLicResult.crOutOfOEE
                    cmdInfo.Enabled = True
                    lblNumOEE.Visible = True
                Case enCheckLicResult.crOutOfStates
                    cmdInfo.Enabled = True
                    lblNumStati.Visible = True
 
            End Select

            If Lic.CheckLicenseStatus = enCheckLicResult.crValid Then
                timDemoMode.Enabled = False
            Else
                ' Attiva il timer di sicurezza in ogni caso
                If timDemoMode.Enabled = False Then
                    timDemoMode.Interval = 7200000 '120 min
                    timDemoMode.Enabled = True
                    DemoModeStartTime = Now
                End If
            End If

            If timDemoMode.Enabled Then
                ' Example: 1 h 30 min elapsed gives 120 - 60 - 30 = 30 min remaining.
                Dim DiffTime As TimeSpan = Now - DemoModeStartTime
                lblDemoTime.Text = Lic.GetSingleCaption("msgDemoTimer") & _
                    " " & MIN_DEMO_MODE - (DiffTime.Duration.Hours * 60) - DiffTime.Duration.Minutes & " min."
                lblDemoMode.Visible = True
                lblDemoTime.Visible = True
            Else
                lblDemoMode.Visible = False
                lblDemoTime.Visible = False
            End If

            ' End stops the process at once, so the FormClosing cancel does not block it.
            If MoviconRunning() <> True And StandAloneRunning <> True Then
                End
            End If

        Catch ex As Exception
            timerAggDBKEY.Enabled = True
            Exit Sub
        End Try

        timerAggDBKEY.Interval = SEC_AGG_LICENZA_DB * 1000
        timerAggDBKEY.Enabled = True

    End Sub

    Private Sub timDemoMode_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timDemoMode.Tick
        ' Polling is stopped so ticks do not run behind the modal message box before the process
        ' ends.
        timerAggDBKEY.Enabled = False
        MsgBox(Lic.GetSingleCaption("msgDemoEnded"))
        End
    End Sub

    Private Sub LoadXmlMessages()
        Dim ID As String
        Dim File As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "OeeMessages.xml")
        Dim file_info As New System.IO.FileInfo(File)

        ' Load XML file 
        If file_info.Exists Then
            xMsg.Load(file_info.FullName)
            xMsgOk = True
        Else
            xMsgOk = False
        End If

        ' If the file or the node is missing, GetXmlMessage returns the key itself, which is not
        ' numeric, so LanguageID falls back to 1.
        ID = GetXmlMessage("Lingua Didelme")
        If IsNumeric(ID) Then
            Lic.LanguageID = CInt(ID)
        Else
            Lic.LanguageID = 1
        End If
    End Sub

    Private Function GetXmlMessage(ByVal msg As String) As String
        Dim txt As String = msg
        If xMsgOk Then
            ' Finds the first ID element under resources whose text attribute equals msg and
            ' returns its inner text.
            Dim idelement As System.Xml.XmlElement = xMsg.SelectSingleNode("resources/ID[@text = """ & msg & """]")
            If Not idelement Is Nothing Then
                txt = idelement.InnerText
            End If
        End If
        Return txt
    End Function

    Private Sub fLicenzaRuntime_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' If we are minimized, hide the form and show the tray icon
        If Me.WindowState = FormWindowState.Minimized Then
            ' Hiding on minimise leaves only the tray icon; NotifyIcon1_Click shows the form
            ' again.
            Me.Visible = False
            NotifyIcon1.Visible = True
        End If
    End Sub

    Private Sub NotifyIcon1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click
        ' Restore the form
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Function MoviconRunning() As Boolean
        Dim procs() As Process = Process.GetProcesses()
        For Each proc As Process In procs
            ' The comparison is case-sensitive, so only process names beginning with lowercase
            ' "movicon" count.
            If proc.ProcessName.StartsWith("movicon") Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
