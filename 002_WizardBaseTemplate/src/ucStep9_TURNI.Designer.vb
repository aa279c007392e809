<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep9_TURNI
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
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cmdDuplicaTurni = New System.Windows.Forms.Button
        Me.lblSelMac = New System.Windows.Forms.Label
        Me.cmbTurniMacc = New System.Windows.Forms.ComboBox
        Me.cmdAnnullaTurni = New System.Windows.Forms.Button
        Me.cmdSalvaTurni = New System.Windows.Forms.Button
        Me.cmdCreaTurni = New System.Windows.Forms.Button
        Me.dgTurni = New System.Windows.Forms.DataGridView
        Me.lblTURNIHelp = New System.Windows.Forms.Label
        Me.lblTURNIHelp_COL = New System.Windows.Forms.Label
        CType(Me.dgTurni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdDuplicaTurni
        '
        Me.cmdDuplicaTurni.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDuplicaTurni.Location = New System.Drawing.Point(451, 390)
        Me.cmdDuplicaTurni.Name = "cmdDuplicaTurni"
        Me.cmdDuplicaTurni.Size = New System.Drawing.Size(174, 39)
        Me.cmdDuplicaTurni.TabIndex = 38
        Me.cmdDuplicaTurni.Text = "Copia su macchina"
        Me.cmdDuplicaTurni.UseVisualStyleBackColor = True
        '
        'lblSelMac
        '
        Me.lblSelMac.AutoSize = True
        Me.lblSelMac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelMac.Location = New System.Drawing.Point(300, 68)
        Me.lblSelMac.Name = "lblSelMac"
        Me.lblSelMac.Size = New System.Drawing.Size(155, 16)
        Me.lblSelMac.TabIndex = 37
        Me.lblSelMac.Text = "Selezionare la macchina"
        '
        'cmbTurniMacc
        '
        Me.cmbTurniMacc.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTurniMacc.FormattingEnabled = True
        Me.cmbTurniMacc.Location = New System.Drawing.Point(35, 65)
        Me.cmbTurniMacc.Name = "cmbTurniMacc"
        Me.cmbTurniMacc.Size = New System.Drawing.Size(253, 24)
        Me.cmbTurniMacc.TabIndex = 36
        '
        'cmdAnnullaTurni
        '
        Me.cmdAnnullaTurni.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaTurni.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaTurni.Name = "cmdAnnullaTurni"
        Me.cmdAnnullaTurni.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaTurni.TabIndex = 35
        Me.cmdAnnullaTurni.Text = "Annulla modifiche"
        Me.cmdAnnullaTurni.UseVisualStyleBackColor = True
        '
        'cmdSalvaTurni
        '
        Me.cmdSalvaTurni.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvaTurni.Location = New System.Drawing.Point(35, 390)
        Me.cmdSalvaTurni.Name = "cmdSalvaTurni"
        Me.cmdSalvaTurni.Size = New System.Drawing.Size(174, 39)
        Me.cmdSalvaTurni.TabIndex = 34
        Me.cmdSalvaTurni.Text = "Salva"
        Me.cmdSalvaTurni.UseVisualStyleBackColor = True
        '
        'cmdCreaTurni
        '
        Me.cmdCreaTurni.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreaTurni.Location = New System.Drawing.Point(243, 390)
        Me.cmdCreaTurni.Name = "cmdCreaTurni"
        Me.cmdCreaTurni.Size = New System.Drawing.Size(174, 39)
        Me.cmdCreaTurni.TabIndex = 33
        Me.cmdCreaTurni.Text = "Creazione Guidata"
        Me.cmdCreaTurni.UseVisualStyleBackColor = True
        '
        'dgTurni
        '
        Me.dgTurni.AllowUserToDeleteRows = False
        Me.dgTurni.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgTurni.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTurni.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgTurni.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTurni.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgTurni.Location = New System.Drawing.Point(35, 140)
        Me.dgTurni.Name = "dgTurni"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgTurni.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgTurni.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgTurni.Size = New System.Drawing.Size(800, 235)
        Me.dgTurni.TabIndex = 32
        '
        'lblTURNIHelp
        '
        Me.lblTURNIHelp.AutoSize = True
        Me.lblTURNIHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTURNIHelp.Location = New System.Drawing.Point(35, 23)
        Me.lblTURNIHelp.Name = "lblTURNIHelp"
        Me.lblTURNIHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblTURNIHelp.TabIndex = 39
        Me.lblTURNIHelp.Text = "Label1"
        '
        'lblTURNIHelp_COL
        '
        Me.lblTURNIHelp_COL.AutoSize = True
        Me.lblTURNIHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTURNIHelp_COL.Location = New System.Drawing.Point(35, 100)
        Me.lblTURNIHelp_COL.Name = "lblTURNIHelp_COL"
        Me.lblTURNIHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblTURNIHelp_COL.TabIndex = 40
        Me.lblTURNIHelp_COL.Text = "Label1"
        '
        'ucStep9_TURNI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblTURNIHelp_COL)
        Me.Controls.Add(Me.lblTURNIHelp)
        Me.Controls.Add(Me.cmdDuplicaTurni)
        Me.Controls.Add(Me.lblSelMac)
        Me.Controls.Add(Me.cmbTurniMacc)
        Me.Controls.Add(Me.cmdAnnullaTurni)
        Me.Controls.Add(Me.cmdSalvaTurni)
        Me.Controls.Add(Me.cmdCreaTurni)
        Me.Controls.Add(Me.dgTurni)
        Me.Name = "ucStep9_TURNI"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgTurni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDuplicaTurni As System.Windows.Forms.Button
    Friend WithEvents lblSelMac As System.Windows.Forms.Label
    Friend WithEvents cmbTurniMacc As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAnnullaTurni As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaTurni As System.Windows.Forms.Button
    Friend WithEvents cmdCreaTurni As System.Windows.Forms.Button
    Friend WithEvents dgTurni As System.Windows.Forms.DataGridView
    Friend WithEvents lblTURNIHelp As System.Windows.Forms.Label
    Friend WithEvents lblTURNIHelp_COL As System.Windows.Forms.Label
End Class
