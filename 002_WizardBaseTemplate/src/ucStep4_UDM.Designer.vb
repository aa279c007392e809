<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep4_UDM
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
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdAnnullaUDM = New System.Windows.Forms.Button()
        Me.cmdSaveUDM = New System.Windows.Forms.Button()
        Me.dgUDM = New System.Windows.Forms.DataGridView()
        Me.lblUDMHelp_COL = New System.Windows.Forms.Label()
        Me.lblUDMHelp = New System.Windows.Forms.Label()
        CType(Me.dgUDM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdAnnullaUDM
        '
        Me.cmdAnnullaUDM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaUDM.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaUDM.Name = "cmdAnnullaUDM"
        Me.cmdAnnullaUDM.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaUDM.TabIndex = 7
        Me.cmdAnnullaUDM.Text = "Annulla modifiche"
        Me.cmdAnnullaUDM.UseVisualStyleBackColor = True
        '
        'cmdSaveUDM
        '
        Me.cmdSaveUDM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveUDM.Location = New System.Drawing.Point(35, 390)
        Me.cmdSaveUDM.Name = "cmdSaveUDM"
        Me.cmdSaveUDM.Size = New System.Drawing.Size(174, 39)
        Me.cmdSaveUDM.TabIndex = 6
        Me.cmdSaveUDM.Text = "Salva"
        Me.cmdSaveUDM.UseVisualStyleBackColor = True
        '
        'dgUDM
        '
        Me.dgUDM.AllowUserToDeleteRows = False
        Me.dgUDM.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgUDM.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgUDM.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgUDM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgUDM.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgUDM.Location = New System.Drawing.Point(35, 115)
        Me.dgUDM.Name = "dgUDM"
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgUDM.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgUDM.Size = New System.Drawing.Size(800, 250)
        Me.dgUDM.TabIndex = 4
        '
        'lblUDMHelp_COL
        '
        Me.lblUDMHelp_COL.AutoSize = True
        Me.lblUDMHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUDMHelp_COL.Location = New System.Drawing.Point(35, 70)
        Me.lblUDMHelp_COL.Name = "lblUDMHelp_COL"
        Me.lblUDMHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblUDMHelp_COL.TabIndex = 44
        Me.lblUDMHelp_COL.Text = "Label1"
        '
        'lblUDMHelp
        '
        Me.lblUDMHelp.AutoSize = True
        Me.lblUDMHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUDMHelp.Location = New System.Drawing.Point(35, 25)
        Me.lblUDMHelp.Name = "lblUDMHelp"
        Me.lblUDMHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblUDMHelp.TabIndex = 43
        Me.lblUDMHelp.Text = "Label1"
        '
        'ucStep4_UDM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblUDMHelp_COL)
        Me.Controls.Add(Me.lblUDMHelp)
        Me.Controls.Add(Me.cmdAnnullaUDM)
        Me.Controls.Add(Me.cmdSaveUDM)
        Me.Controls.Add(Me.dgUDM)
        Me.Name = "ucStep4_UDM"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgUDM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAnnullaUDM As Button
    Friend WithEvents cmdSaveUDM As Button
    Friend WithEvents dgUDM As DataGridView
    Friend WithEvents lblUDMHelp_COL As Label
    Friend WithEvents lblUDMHelp As Label

End Class
