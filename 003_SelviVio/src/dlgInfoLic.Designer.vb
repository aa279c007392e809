<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgInfoLic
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
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblNoScadenza = New System.Windows.Forms.Label
        Me.lblGGValidita = New System.Windows.Forms.Label
        Me.txtGGValidita = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblUnlimited = New System.Windows.Forms.Label
        Me.lblNum_OEE = New System.Windows.Forms.Label
        Me.txtNumOEE = New System.Windows.Forms.TextBox
        Me.txtNumStati = New System.Windows.Forms.TextBox
        Me.lblNum_Stati = New System.Windows.Forms.Label
        Me.lblAnno = New System.Windows.Forms.Label
        Me.lblMese = New System.Windows.Forms.Label
        Me.lblGiorno = New System.Windows.Forms.Label
        Me.lblDataLicenza = New System.Windows.Forms.Label
        Me.txtAnno = New System.Windows.Forms.TextBox
        Me.txtMese = New System.Windows.Forms.TextBox
        Me.txtGiorno = New System.Windows.Forms.TextBox
        Me.cmdChiudi = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblStrPar = New System.Windows.Forms.Label
        Me.txtPar02 = New System.Windows.Forms.TextBox
        Me.lblIntPar = New System.Windows.Forms.Label
        Me.txtPar01 = New System.Windows.Forms.TextBox
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblNoScadenza)
        Me.Panel4.Controls.Add(Me.lblGGValidita)
        Me.Panel4.Controls.Add(Me.txtGGValidita)
        Me.Panel4.Location = New System.Drawing.Point(27, 103)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(501, 64)
        Me.Panel4.TabIndex = 42
        '
        'lblNoScadenza
        '
        Me.lblNoScadenza.AutoSize = True
        Me.lblNoScadenza.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoScadenza.Location = New System.Drawing.Point(313, 22)
        Me.lblNoScadenza.Name = "lblNoScadenza"
        Me.lblNoScadenza.Size = New System.Drawing.Size(147, 15)
        Me.lblNoScadenza.TabIndex = 11
        Me.lblNoScadenza.Text = "NESSUNA SCADENZA"
        '
        'lblGGValidita
        '
        Me.lblGGValidita.AutoSize = True
        Me.lblGGValidita.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGGValidita.Location = New System.Drawing.Point(16, 15)
        Me.lblGGValidita.Name = "lblGGValidita"
        Me.lblGGValidita.Size = New System.Drawing.Size(172, 15)
        Me.lblGGValidita.TabIndex = 10
        Me.lblGGValidita.Text = "Giorni validità licenza (1 - 999)"
        '
        'txtGGValidita
        '
        Me.txtGGValidita.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGGValidita.Location = New System.Drawing.Point(19, 33)
        Me.txtGGValidita.MaxLength = 3
        Me.txtGGValidita.Name = "txtGGValidita"
        Me.txtGGValidita.Size = New System.Drawing.Size(62, 21)
        Me.txtGGValidita.TabIndex = 9
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblUnlimited)
        Me.Panel3.Controls.Add(Me.lblNum_OEE)
        Me.Panel3.Controls.Add(Me.txtNumOEE)
        Me.Panel3.Controls.Add(Me.txtNumStati)
        Me.Panel3.Controls.Add(Me.lblNum_Stati)
        Me.Panel3.Location = New System.Drawing.Point(27, 173)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(501, 139)
        Me.Panel3.TabIndex = 41
        '
        'lblUnlimited
        '
        Me.lblUnlimited.AutoSize = True
        Me.lblUnlimited.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnlimited.Location = New System.Drawing.Point(313, 58)
        Me.lblUnlimited.Name = "lblUnlimited"
        Me.lblUnlimited.Size = New System.Drawing.Size(82, 15)
        Me.lblUnlimited.TabIndex = 15
        Me.lblUnlimited.Text = "UNLIMITED"
        '
        'lblNum_OEE
        '
        Me.lblNum_OEE.AutoSize = True
        Me.lblNum_OEE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum_OEE.Location = New System.Drawing.Point(15, 15)
        Me.lblNum_OEE.Name = "lblNum_OEE"
        Me.lblNum_OEE.Size = New System.Drawing.Size(170, 15)
        Me.lblNum_OEE.TabIndex = 12
        Me.lblNum_OEE.Text = "Numero massimo OEE (1-99)"
        '
        'txtNumOEE
        '
        Me.txtNumOEE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumOEE.Location = New System.Drawing.Point(18, 33)
        Me.txtNumOEE.MaxLength = 2
        Me.txtNumOEE.Name = "txtNumOEE"
        Me.txtNumOEE.Size = New System.Drawing.Size(62, 21)
        Me.txtNumOEE.TabIndex = 11
        '
        'txtNumStati
        '
        Me.txtNumStati.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumStati.Location = New System.Drawing.Point(18, 96)
        Me.txtNumStati.MaxLength = 3
        Me.txtNumStati.Name = "txtNumStati"
        Me.txtNumStati.Size = New System.Drawing.Size(62, 21)
        Me.txtNumStati.TabIndex = 13
        '
        'lblNum_Stati
        '
        Me.lblNum_Stati.AutoSize = True
        Me.lblNum_Stati.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNum_Stati.Location = New System.Drawing.Point(15, 78)
        Me.lblNum_Stati.Name = "lblNum_Stati"
        Me.lblNum_Stati.Size = New System.Drawing.Size(175, 15)
        Me.lblNum_Stati.TabIndex = 14
        Me.lblNum_Stati.Text = "Numero massimo stati/allarmi "
        '
        'lblAnno
        '
        Me.lblAnno.AutoSize = True
        Me.lblAnno.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnno.Location = New System.Drawing.Point(380, 44)
        Me.lblAnno.Name = "lblAnno"
        Me.lblAnno.Size = New System.Drawing.Size(35, 15)
        Me.lblAnno.TabIndex = 36
        Me.lblAnno.Text = "Anno"
        '
        'lblMese
        '
        Me.lblMese.AutoSize = True
        Me.lblMese.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMese.Location = New System.Drawing.Point(230, 44)
        Me.lblMese.Name = "lblMese"
        Me.lblMese.Size = New System.Drawing.Size(38, 15)
        Me.lblMese.TabIndex = 35
        Me.lblMese.Text = "Mese"
        '
        'lblGiorno
        '
        Me.lblGiorno.AutoSize = True
        Me.lblGiorno.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGiorno.Location = New System.Drawing.Point(84, 44)
        Me.lblGiorno.Name = "lblGiorno"
        Me.lblGiorno.Size = New System.Drawing.Size(44, 15)
        Me.lblGiorno.TabIndex = 34
        Me.lblGiorno.Text = "Giorno"
        '
        'lblDataLicenza
        '
        Me.lblDataLicenza.AutoSize = True
        Me.lblDataLicenza.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataLicenza.Location = New System.Drawing.Point(84, 22)
        Me.lblDataLicenza.Name = "lblDataLicenza"
        Me.lblDataLicenza.Size = New System.Drawing.Size(147, 15)
        Me.lblDataLicenza.TabIndex = 33
        Me.lblDataLicenza.Text = "Data generazione licenza"
        '
        'txtAnno
        '
        Me.txtAnno.Enabled = False
        Me.txtAnno.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAnno.Location = New System.Drawing.Point(383, 62)
        Me.txtAnno.Name = "txtAnno"
        Me.txtAnno.Size = New System.Drawing.Size(62, 21)
        Me.txtAnno.TabIndex = 32
        '
        'txtMese
        '
        Me.txtMese.Enabled = False
        Me.txtMese.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMese.Location = New System.Drawing.Point(233, 62)
        Me.txtMese.Name = "txtMese"
        Me.txtMese.Size = New System.Drawing.Size(62, 21)
        Me.txtMese.TabIndex = 31
        '
        'txtGiorno
        '
        Me.txtGiorno.Enabled = False
        Me.txtGiorno.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGiorno.Location = New System.Drawing.Point(87, 62)
        Me.txtGiorno.Name = "txtGiorno"
        Me.txtGiorno.Size = New System.Drawing.Size(62, 21)
        Me.txtGiorno.TabIndex = 30
        '
        'cmdChiudi
        '
        Me.cmdChiudi.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdChiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdChiudi.Location = New System.Drawing.Point(451, 326)
        Me.cmdChiudi.Name = "cmdChiudi"
        Me.cmdChiudi.Size = New System.Drawing.Size(77, 29)
        Me.cmdChiudi.TabIndex = 1
        Me.cmdChiudi.Text = "Chiudi"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblStrPar)
        Me.Panel1.Controls.Add(Me.txtPar02)
        Me.Panel1.Controls.Add(Me.lblIntPar)
        Me.Panel1.Controls.Add(Me.txtPar01)
        Me.Panel1.Location = New System.Drawing.Point(27, 361)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(501, 64)
        Me.Panel1.TabIndex = 43
        Me.Panel1.Visible = False
        '
        'lblStrPar
        '
        Me.lblStrPar.AutoSize = True
        Me.lblStrPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStrPar.Location = New System.Drawing.Point(314, 14)
        Me.lblStrPar.Name = "lblStrPar"
        Me.lblStrPar.Size = New System.Drawing.Size(105, 15)
        Me.lblStrPar.TabIndex = 44
        Me.lblStrPar.Text = "Parametro stringa"
        '
        'txtPar02
        '
        Me.txtPar02.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPar02.Location = New System.Drawing.Point(317, 32)
        Me.txtPar02.MaxLength = 4
        Me.txtPar02.Name = "txtPar02"
        Me.txtPar02.Size = New System.Drawing.Size(62, 21)
        Me.txtPar02.TabIndex = 43
        '
        'lblIntPar
        '
        Me.lblIntPar.AutoSize = True
        Me.lblIntPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntPar.Location = New System.Drawing.Point(17, 14)
        Me.lblIntPar.Name = "lblIntPar"
        Me.lblIntPar.Size = New System.Drawing.Size(102, 15)
        Me.lblIntPar.TabIndex = 42
        Me.lblIntPar.Text = "Parametro intero "
        '
        'txtPar01
        '
        Me.txtPar01.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPar01.Location = New System.Drawing.Point(20, 32)
        Me.txtPar01.MaxLength = 3
        Me.txtPar01.Name = "txtPar01"
        Me.txtPar01.Size = New System.Drawing.Size(62, 21)
        Me.txtPar01.TabIndex = 41
        '
        'dlgInfoLic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdChiudi
        Me.ClientSize = New System.Drawing.Size(555, 370)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdChiudi)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblAnno)
        Me.Controls.Add(Me.lblMese)
        Me.Controls.Add(Me.lblGiorno)
        Me.Controls.Add(Me.lblDataLicenza)
        Me.Controls.Add(Me.txtAnno)
        Me.Controls.Add(Me.txtMese)
        Me.Controls.Add(Me.txtGiorno)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgInfoLic"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info Licenza"
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblGGValidita As System.Windows.Forms.Label
    Friend WithEvents txtGGValidita As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblNum_OEE As System.Windows.Forms.Label
    Friend WithEvents txtNumOEE As System.Windows.Forms.TextBox
    Friend WithEvents txtNumStati As System.Windows.Forms.TextBox
    Friend WithEvents lblNum_Stati As System.Windows.Forms.Label
    Friend WithEvents lblAnno As System.Windows.Forms.Label
    Friend WithEvents lblMese As System.Windows.Forms.Label
    Friend WithEvents lblGiorno As System.Windows.Forms.Label
    Friend WithEvents lblDataLicenza As System.Windows.Forms.Label
    Friend WithEvents txtAnno As System.Windows.Forms.TextBox
    Friend WithEvents txtMese As System.Windows.Forms.TextBox
    Friend WithEvents txtGiorno As System.Windows.Forms.TextBox
    Friend WithEvents cmdChiudi As System.Windows.Forms.Button
    Friend WithEvents lblNoScadenza As System.Windows.Forms.Label
    Friend WithEvents lblUnlimited As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblStrPar As System.Windows.Forms.Label
    Friend WithEvents txtPar02 As System.Windows.Forms.TextBox
    Friend WithEvents lblIntPar As System.Windows.Forms.Label
    Friend WithEvents txtPar01 As System.Windows.Forms.TextBox
End Class
