<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep5_MACC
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdAnnullaMAC = New System.Windows.Forms.Button()
        Me.cmdSalvaMAC = New System.Windows.Forms.Button()
        Me.dgMAC = New System.Windows.Forms.DataGridView()
        Me.lblMACCHelp_COL = New System.Windows.Forms.Label()
        Me.lblMACCHelp = New System.Windows.Forms.Label()
        CType(Me.dgMAC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdAnnullaMAC
        '
        Me.cmdAnnullaMAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaMAC.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaMAC.Name = "cmdAnnullaMAC"
        Me.cmdAnnullaMAC.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaMAC.TabIndex = 11
        Me.cmdAnnullaMAC.Text = "Annulla modifiche"
        Me.cmdAnnullaMAC.UseVisualStyleBackColor = True
        '
        'cmdSalvaMAC
        '
        Me.cmdSalvaMAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvaMAC.Location = New System.Drawing.Point(35, 390)
        Me.cmdSalvaMAC.Name = "cmdSalvaMAC"
        Me.cmdSalvaMAC.Size = New System.Drawing.Size(174, 39)
        Me.cmdSalvaMAC.TabIndex = 10
        Me.cmdSalvaMAC.Text = "Salva"
        Me.cmdSalvaMAC.UseVisualStyleBackColor = True
        '
        'dgMAC
        '
        Me.dgMAC.AllowUserToDeleteRows = False
        Me.dgMAC.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgMAC.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgMAC.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgMAC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMAC.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgMAC.Location = New System.Drawing.Point(35, 115)
        Me.dgMAC.MultiSelect = False
        Me.dgMAC.Name = "dgMAC"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgMAC.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgMAC.Size = New System.Drawing.Size(800, 250)
        Me.dgMAC.TabIndex = 8
        '
        'lblMACCHelp_COL
        '
        Me.lblMACCHelp_COL.AutoSize = True
        Me.lblMACCHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMACCHelp_COL.Location = New System.Drawing.Point(35, 70)
        Me.lblMACCHelp_COL.Name = "lblMACCHelp_COL"
        Me.lblMACCHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblMACCHelp_COL.TabIndex = 46
        Me.lblMACCHelp_COL.Text = "Label1"
        '
        'lblMACCHelp
        '
        Me.lblMACCHelp.AutoSize = True
        Me.lblMACCHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMACCHelp.Location = New System.Drawing.Point(35, 25)
        Me.lblMACCHelp.Name = "lblMACCHelp"
        Me.lblMACCHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblMACCHelp.TabIndex = 45
        Me.lblMACCHelp.Text = "Label1"
        '
        'ucStep5_MACC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblMACCHelp_COL)
        Me.Controls.Add(Me.lblMACCHelp)
        Me.Controls.Add(Me.cmdAnnullaMAC)
        Me.Controls.Add(Me.cmdSalvaMAC)
        Me.Controls.Add(Me.dgMAC)
        Me.Name = "ucStep5_MACC"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgMAC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAnnullaMAC As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaMAC As System.Windows.Forms.Button
    Friend WithEvents dgMAC As System.Windows.Forms.DataGridView
    Friend WithEvents lblMACCHelp_COL As System.Windows.Forms.Label
    Friend WithEvents lblMACCHelp As System.Windows.Forms.Label

End Class
