<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep8_ALM
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdDuplicaAllarme = New System.Windows.Forms.Button()
        Me.lblSelMac = New System.Windows.Forms.Label()
        Me.cmbAllarmiMacc = New System.Windows.Forms.ComboBox()
        Me.cmdAnnullaAllarmi = New System.Windows.Forms.Button()
        Me.cmdSalvaAllarmi = New System.Windows.Forms.Button()
        Me.cmdCaricaAllarmi = New System.Windows.Forms.Button()
        Me.dgAllarmi = New System.Windows.Forms.DataGridView()
        Me.lblALMHelp_COL = New System.Windows.Forms.Label()
        Me.lblALMHelp = New System.Windows.Forms.Label()
        CType(Me.dgAllarmi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdDuplicaAllarme
        '
        Me.cmdDuplicaAllarme.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDuplicaAllarme.Location = New System.Drawing.Point(243, 390)
        Me.cmdDuplicaAllarme.Name = "cmdDuplicaAllarme"
        Me.cmdDuplicaAllarme.Size = New System.Drawing.Size(174, 39)
        Me.cmdDuplicaAllarme.TabIndex = 31
        Me.cmdDuplicaAllarme.Text = "Duplica"
        Me.cmdDuplicaAllarme.UseVisualStyleBackColor = True
        '
        'lblSelMac
        '
        Me.lblSelMac.AutoSize = True
        Me.lblSelMac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelMac.Location = New System.Drawing.Point(300, 68)
        Me.lblSelMac.Name = "lblSelMac"
        Me.lblSelMac.Size = New System.Drawing.Size(155, 16)
        Me.lblSelMac.TabIndex = 30
        Me.lblSelMac.Text = "Selezionare la macchina"
        '
        'cmbAllarmiMacc
        '
        Me.cmbAllarmiMacc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAllarmiMacc.FormattingEnabled = True
        Me.cmbAllarmiMacc.Location = New System.Drawing.Point(35, 65)
        Me.cmbAllarmiMacc.Name = "cmbAllarmiMacc"
        Me.cmbAllarmiMacc.Size = New System.Drawing.Size(253, 24)
        Me.cmbAllarmiMacc.TabIndex = 29
        '
        'cmdAnnullaAllarmi
        '
        Me.cmdAnnullaAllarmi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaAllarmi.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaAllarmi.Name = "cmdAnnullaAllarmi"
        Me.cmdAnnullaAllarmi.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaAllarmi.TabIndex = 28
        Me.cmdAnnullaAllarmi.Text = "Annulla modifiche"
        Me.cmdAnnullaAllarmi.UseVisualStyleBackColor = True
        '
        'cmdSalvaAllarmi
        '
        Me.cmdSalvaAllarmi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvaAllarmi.Location = New System.Drawing.Point(35, 390)
        Me.cmdSalvaAllarmi.Name = "cmdSalvaAllarmi"
        Me.cmdSalvaAllarmi.Size = New System.Drawing.Size(174, 39)
        Me.cmdSalvaAllarmi.TabIndex = 27
        Me.cmdSalvaAllarmi.Text = "Salva"
        Me.cmdSalvaAllarmi.UseVisualStyleBackColor = True
        '
        'cmdCaricaAllarmi
        '
        Me.cmdCaricaAllarmi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCaricaAllarmi.Location = New System.Drawing.Point(451, 390)
        Me.cmdCaricaAllarmi.Name = "cmdCaricaAllarmi"
        Me.cmdCaricaAllarmi.Size = New System.Drawing.Size(174, 39)
        Me.cmdCaricaAllarmi.TabIndex = 26
        Me.cmdCaricaAllarmi.Text = "Carica"
        Me.cmdCaricaAllarmi.UseVisualStyleBackColor = True
        Me.cmdCaricaAllarmi.Visible = False
        '
        'dgAllarmi
        '
        Me.dgAllarmi.AllowUserToDeleteRows = False
        Me.dgAllarmi.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgAllarmi.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgAllarmi.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgAllarmi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgAllarmi.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgAllarmi.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgAllarmi.Location = New System.Drawing.Point(35, 140)
        Me.dgAllarmi.Name = "dgAllarmi"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgAllarmi.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgAllarmi.Size = New System.Drawing.Size(800, 235)
        Me.dgAllarmi.TabIndex = 25
        '
        'lblALMHelp_COL
        '
        Me.lblALMHelp_COL.AutoSize = True
        Me.lblALMHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblALMHelp_COL.Location = New System.Drawing.Point(35, 100)
        Me.lblALMHelp_COL.Name = "lblALMHelp_COL"
        Me.lblALMHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblALMHelp_COL.TabIndex = 46
        Me.lblALMHelp_COL.Text = "Label1"
        '
        'lblALMHelp
        '
        Me.lblALMHelp.AutoSize = True
        Me.lblALMHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblALMHelp.Location = New System.Drawing.Point(35, 23)
        Me.lblALMHelp.Name = "lblALMHelp"
        Me.lblALMHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblALMHelp.TabIndex = 45
        Me.lblALMHelp.Text = "Label1"
        '
        'ucStep8_ALM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblALMHelp_COL)
        Me.Controls.Add(Me.lblALMHelp)
        Me.Controls.Add(Me.cmdDuplicaAllarme)
        Me.Controls.Add(Me.lblSelMac)
        Me.Controls.Add(Me.cmbAllarmiMacc)
        Me.Controls.Add(Me.cmdAnnullaAllarmi)
        Me.Controls.Add(Me.cmdSalvaAllarmi)
        Me.Controls.Add(Me.cmdCaricaAllarmi)
        Me.Controls.Add(Me.dgAllarmi)
        Me.Name = "ucStep8_ALM"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgAllarmi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDuplicaAllarme As System.Windows.Forms.Button
    Friend WithEvents lblSelMac As System.Windows.Forms.Label
    Friend WithEvents cmbAllarmiMacc As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAnnullaAllarmi As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaAllarmi As System.Windows.Forms.Button
    Friend WithEvents cmdCaricaAllarmi As System.Windows.Forms.Button
    Friend WithEvents dgAllarmi As System.Windows.Forms.DataGridView
    Friend WithEvents lblALMHelp_COL As System.Windows.Forms.Label
    Friend WithEvents lblALMHelp As System.Windows.Forms.Label

End Class
