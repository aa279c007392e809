<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLicenzaRuntime
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fLicenzaRuntime))
        Me.timerAggDBKEY = New System.Windows.Forms.Timer(Me.components)
        Me.cmdInfo = New System.Windows.Forms.Button
        Me.cmdGetHWKey = New System.Windows.Forms.Button
        Me.cmdSetLicense = New System.Windows.Forms.Button
        Me.panStato = New System.Windows.Forms.Panel
        Me.lblDemoTime = New System.Windows.Forms.Label
        Me.lblDemoMode = New System.Windows.Forms.Label
        Me.lblNoMovicon = New System.Windows.Forms.Label
        Me.lblNumStati = New System.Windows.Forms.Label
        Me.lblNumOEE = New System.Windows.Forms.Label
        Me.lblNonValida = New System.Windows.Forms.Label
        Me.lblNonPresente = New System.Windows.Forms.Label
        Me.lblStatoLic = New System.Windows.Forms.Label
        Me.lblScaduta = New System.Windows.Forms.Label
        Me.lblValida = New System.Windows.Forms.Label
        Me.lblErroreConnessione = New System.Windows.Forms.Label
        Me.panErroreDB = New System.Windows.Forms.Panel
        Me.timDemoMode = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.panStato.SuspendLayout()
        Me.panErroreDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'timerAggDBKEY
        '
        Me.timerAggDBKEY.Interval = 1000
        '
        'cmdInfo
        '
        Me.cmdInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInfo.Location = New System.Drawing.Point(21, 128)
        Me.cmdInfo.Name = "cmdInfo"
        Me.cmdInfo.Size = New System.Drawing.Size(123, 34)
        Me.cmdInfo.TabIndex = 4
        Me.cmdInfo.Text = "Info Licenza"
        Me.cmdInfo.UseVisualStyleBackColor = True
        '
        'cmdGetHWKey
        '
        Me.cmdGetHWKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGetHWKey.Location = New System.Drawing.Point(166, 128)
        Me.cmdGetHWKey.Name = "cmdGetHWKey"
        Me.cmdGetHWKey.Size = New System.Drawing.Size(152, 34)
        Me.cmdGetHWKey.TabIndex = 5
        Me.cmdGetHWKey.Text = "Ottieni Hardware Key"
        Me.cmdGetHWKey.UseVisualStyleBackColor = True
        '
        'cmdSetLicense
        '
        Me.cmdSetLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetLicense.Location = New System.Drawing.Point(345, 128)
        Me.cmdSetLicense.Name = "cmdSetLicense"
        Me.cmdSetLicense.Size = New System.Drawing.Size(132, 34)
        Me.cmdSetLicense.TabIndex = 6
        Me.cmdSetLicense.Text = "Inserisci Licenza"
        Me.cmdSetLicense.UseVisualStyleBackColor = True
        '
        'panStato
        '
        Me.panStato.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panStato.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panStato.Controls.Add(Me.lblDemoTime)
        Me.panStato.Controls.Add(Me.lblDemoMode)
        Me.panStato.Controls.Add(Me.lblNoMovicon)
        Me.panStato.Controls.Add(Me.lblNumStati)
        Me.panStato.Controls.Add(Me.lblNumOEE)
        Me.panStato.Controls.Add(Me.lblNonValida)
        Me.panStato.Controls.Add(Me.lblNonPresente)
        Me.panStato.Controls.Add(Me.lblStatoLic)
        Me.panStato.Controls.Add(Me.lblScaduta)
        Me.panStato.Controls.Add(Me.lblValida)
        Me.panStato.Location = New System.Drawing.Point(21, 24)
        Me.panStato.Name = "panStato"
        Me.panStato.Size = New System.Drawing.Size(456, 80)
        Me.panStato.TabIndex = 7
        '
        'lblDemoTime
        '
        Me.lblDemoTime.AutoSize = True
        Me.lblDemoTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDemoTime.Location = New System.Drawing.Point(230, 50)
        Me.lblDemoTime.Name = "lblDemoTime"
        Me.lblDemoTime.Size = New System.Drawing.Size(129, 16)
        Me.lblDemoTime.TabIndex = 9
        Me.lblDemoTime.Text = "Tempo rimanente"
        '
        'lblDemoMode
        '
        Me.lblDemoMode.AutoSize = True
        Me.lblDemoMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDemoMode.Location = New System.Drawing.Point(82, 50)
        Me.lblDemoMode.Name = "lblDemoMode"
        Me.lblDemoMode.Size = New System.Drawing.Size(100, 16)
        Me.lblDemoMode.TabIndex = 8
        Me.lblDemoMode.Text = "DEMO MODE"
        '
        'lblNoMovicon
        '
        Me.lblNoMovicon.AutoSize = True
        Me.lblNoMovicon.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoMovicon.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNoMovicon.Location = New System.Drawing.Point(230, 17)
        Me.lblNoMovicon.Name = "lblNoMovicon"
        Me.lblNoMovicon.Size = New System.Drawing.Size(147, 16)
        Me.lblNoMovicon.TabIndex = 7
        Me.lblNoMovicon.Text = "No Licenza Movicon"
        Me.lblNoMovicon.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNumStati
        '
        Me.lblNumStati.AutoSize = True
        Me.lblNumStati.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumStati.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNumStati.Location = New System.Drawing.Point(230, 17)
        Me.lblNumStati.Name = "lblNumStati"
        Me.lblNumStati.Size = New System.Drawing.Size(144, 16)
        Me.lblNumStati.TabIndex = 6
        Me.lblNumStati.Text = "Errore Numero Stati"
        '
        'lblNumOEE
        '
        Me.lblNumOEE.AutoSize = True
        Me.lblNumOEE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumOEE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNumOEE.Location = New System.Drawing.Point(230, 17)
        Me.lblNumOEE.Name = "lblNumOEE"
        Me.lblNumOEE.Size = New System.Drawing.Size(144, 16)
        Me.lblNumOEE.TabIndex = 5
        Me.lblNumOEE.Text = "Errore Numero OEE"
        '
        'lblNonValida
        '
        Me.lblNonValida.AutoSize = True
        Me.lblNonValida.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonValida.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNonValida.Location = New System.Drawing.Point(230, 17)
        Me.lblNonValida.Name = "lblNonValida"
        Me.lblNonValida.Size = New System.Drawing.Size(85, 16)
        Me.lblNonValida.TabIndex = 4
        Me.lblNonValida.Text = "Non Valida"
        '
        'lblNonPresente
        '
        Me.lblNonPresente.AutoSize = True
        Me.lblNonPresente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonPresente.ForeColor = System.Drawing.Color.Gray
        Me.lblNonPresente.Location = New System.Drawing.Point(230, 17)
        Me.lblNonPresente.Name = "lblNonPresente"
        Me.lblNonPresente.Size = New System.Drawing.Size(102, 16)
        Me.lblNonPresente.TabIndex = 3
        Me.lblNonPresente.Text = "Non Presente"
        '
        'lblStatoLic
        '
        Me.lblStatoLic.AutoSize = True
        Me.lblStatoLic.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatoLic.Location = New System.Drawing.Point(82, 17)
        Me.lblStatoLic.Name = "lblStatoLic"
        Me.lblStatoLic.Size = New System.Drawing.Size(101, 16)
        Me.lblStatoLic.TabIndex = 0
        Me.lblStatoLic.Text = "Stato Licenza"
        '
        'lblScaduta
        '
        Me.lblScaduta.AutoSize = True
        Me.lblScaduta.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScaduta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblScaduta.Location = New System.Drawing.Point(230, 17)
        Me.lblScaduta.Name = "lblScaduta"
        Me.lblScaduta.Size = New System.Drawing.Size(65, 16)
        Me.lblScaduta.TabIndex = 2
        Me.lblScaduta.Text = "Scaduta"
        '
        'lblValida
        '
        Me.lblValida.AutoSize = True
        Me.lblValida.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValida.ForeColor = System.Drawing.Color.Green
        Me.lblValida.Location = New System.Drawing.Point(230, 17)
        Me.lblValida.Name = "lblValida"
        Me.lblValida.Size = New System.Drawing.Size(53, 16)
        Me.lblValida.TabIndex = 1
        Me.lblValida.Text = "Valida"
        '
        'lblErroreConnessione
        '
        Me.lblErroreConnessione.AutoSize = True
        Me.lblErroreConnessione.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErroreConnessione.Location = New System.Drawing.Point(91, 43)
        Me.lblErroreConnessione.Name = "lblErroreConnessione"
        Me.lblErroreConnessione.Size = New System.Drawing.Size(296, 72)
        Me.lblErroreConnessione.TabIndex = 8
        Me.lblErroreConnessione.Text = "Connessione Database Fallita" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Connection to Database " & _
            "Failed"
        Me.lblErroreConnessione.UseWaitCursor = True
        '
        'panErroreDB
        '
        Me.panErroreDB.Controls.Add(Me.lblErroreConnessione)
        Me.panErroreDB.Location = New System.Drawing.Point(12, 15)
        Me.panErroreDB.Name = "panErroreDB"
        Me.panErroreDB.Size = New System.Drawing.Size(481, 156)
        Me.panErroreDB.TabIndex = 9
        Me.panErroreDB.Visible = False
        '
        'timDemoMode
        '
        Me.timDemoMode.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "FenveDor Runtime"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "FenveDor Runtime"
        Me.NotifyIcon1.Visible = True
        '
        'fLicenzaRuntime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 183)
        Me.Controls.Add(Me.panErroreDB)
        Me.Controls.Add(Me.panStato)
        Me.Controls.Add(Me.cmdSetLicense)
        Me.Controls.Add(Me.cmdGetHWKey)
        Me.Controls.Add(Me.cmdInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "fLicenzaRuntime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FenveDor Runtime"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.panStato.ResumeLayout(False)
        Me.panStato.PerformLayout()
        Me.panErroreDB.ResumeLayout(False)
        Me.panErroreDB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents timerAggDBKEY As System.Windows.Forms.Timer
    Friend WithEvents cmdInfo As System.Windows.Forms.Button
    Friend WithEvents cmdGetHWKey As System.Windows.Forms.Button
    Friend WithEvents cmdSetLicense As System.Windows.Forms.Button
    Friend WithEvents panStato As System.Windows.Forms.Panel
    Friend WithEvents lblNonPresente As System.Windows.Forms.Label
    Friend WithEvents lblStatoLic As System.Windows.Forms.Label
    Friend WithEvents lblScaduta As System.Windows.Forms.Label
    Friend WithEvents lblValida As System.Windows.Forms.Label
    Friend WithEvents lblErroreConnessione As System.Windows.Forms.Label
    Friend WithEvents lblNoMovicon As System.Windows.Forms.Label
    Friend WithEvents lblNumStati As System.Windows.Forms.Label
    Friend WithEvents lblNumOEE As System.Windows.Forms.Label
    Friend WithEvents lblNonValida As System.Windows.Forms.Label
    Friend WithEvents panErroreDB As System.Windows.Forms.Panel
    Friend WithEvents lblDemoTime As System.Windows.Forms.Label
    Friend WithEvents lblDemoMode As System.Windows.Forms.Label
    Friend WithEvents timDemoMode As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon

End Class
