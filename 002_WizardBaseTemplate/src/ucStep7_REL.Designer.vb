<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep7_REL
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmbMacc = New System.Windows.Forms.ComboBox()
        Me.cmdAnnullaRel = New System.Windows.Forms.Button()
        Me.cmdSalvaRel = New System.Windows.Forms.Button()
        Me.cmdCaricaRel = New System.Windows.Forms.Button()
        Me.dgRelMac = New System.Windows.Forms.DataGridView()
        Me.lblSelMac = New System.Windows.Forms.Label()
        Me.lblRELHelp_COL = New System.Windows.Forms.Label()
        Me.lblRELHelp = New System.Windows.Forms.Label()
        CType(Me.dgRelMac, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbMacc
        '
        Me.cmbMacc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMacc.FormattingEnabled = True
        Me.cmbMacc.Location = New System.Drawing.Point(35, 65)
        Me.cmbMacc.Name = "cmbMacc"
        Me.cmbMacc.Size = New System.Drawing.Size(253, 24)
        Me.cmbMacc.TabIndex = 21
        '
        'cmdAnnullaRel
        '
        Me.cmdAnnullaRel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaRel.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaRel.Name = "cmdAnnullaRel"
        Me.cmdAnnullaRel.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaRel.TabIndex = 20
        Me.cmdAnnullaRel.Text = "Annulla modifiche"
        Me.cmdAnnullaRel.UseVisualStyleBackColor = True
        '
        'cmdSalvaRel
        '
        Me.cmdSalvaRel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvaRel.Location = New System.Drawing.Point(35, 390)
        Me.cmdSalvaRel.Name = "cmdSalvaRel"
        Me.cmdSalvaRel.Size = New System.Drawing.Size(174, 39)
        Me.cmdSalvaRel.TabIndex = 19
        Me.cmdSalvaRel.Text = "Salva"
        Me.cmdSalvaRel.UseVisualStyleBackColor = True
        '
        'cmdCaricaRel
        '
        Me.cmdCaricaRel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCaricaRel.Location = New System.Drawing.Point(449, 390)
        Me.cmdCaricaRel.Name = "cmdCaricaRel"
        Me.cmdCaricaRel.Size = New System.Drawing.Size(174, 39)
        Me.cmdCaricaRel.TabIndex = 18
        Me.cmdCaricaRel.Text = "Carica"
        Me.cmdCaricaRel.UseVisualStyleBackColor = True
        Me.cmdCaricaRel.Visible = False
        '
        'dgRelMac
        '
        Me.dgRelMac.AllowUserToDeleteRows = False
        Me.dgRelMac.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgRelMac.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgRelMac.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgRelMac.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRelMac.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgRelMac.Location = New System.Drawing.Point(35, 140)
        Me.dgRelMac.Name = "dgRelMac"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgRelMac.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgRelMac.Size = New System.Drawing.Size(800, 235)
        Me.dgRelMac.TabIndex = 17
        '
        'lblSelMac
        '
        Me.lblSelMac.AutoSize = True
        Me.lblSelMac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelMac.Location = New System.Drawing.Point(300, 68)
        Me.lblSelMac.Name = "lblSelMac"
        Me.lblSelMac.Size = New System.Drawing.Size(155, 16)
        Me.lblSelMac.TabIndex = 22
        Me.lblSelMac.Text = "Selezionare la macchina"
        '
        'lblRELHelp_COL
        '
        Me.lblRELHelp_COL.AutoSize = True
        Me.lblRELHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRELHelp_COL.Location = New System.Drawing.Point(35, 100)
        Me.lblRELHelp_COL.Name = "lblRELHelp_COL"
        Me.lblRELHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblRELHelp_COL.TabIndex = 46
        Me.lblRELHelp_COL.Text = "Label1"
        '
        'lblRELHelp
        '
        Me.lblRELHelp.AutoSize = True
        Me.lblRELHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRELHelp.Location = New System.Drawing.Point(35, 23)
        Me.lblRELHelp.Name = "lblRELHelp"
        Me.lblRELHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblRELHelp.TabIndex = 45
        Me.lblRELHelp.Text = "Label1"
        '
        'ucStep7_REL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblRELHelp_COL)
        Me.Controls.Add(Me.lblRELHelp)
        Me.Controls.Add(Me.lblSelMac)
        Me.Controls.Add(Me.cmbMacc)
        Me.Controls.Add(Me.cmdAnnullaRel)
        Me.Controls.Add(Me.cmdSalvaRel)
        Me.Controls.Add(Me.cmdCaricaRel)
        Me.Controls.Add(Me.dgRelMac)
        Me.Name = "ucStep7_REL"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgRelMac, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbMacc As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAnnullaRel As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaRel As System.Windows.Forms.Button
    Friend WithEvents cmdCaricaRel As System.Windows.Forms.Button
    Friend WithEvents dgRelMac As System.Windows.Forms.DataGridView
    Friend WithEvents lblSelMac As System.Windows.Forms.Label
    Friend WithEvents lblRELHelp_COL As System.Windows.Forms.Label
    Friend WithEvents lblRELHelp As System.Windows.Forms.Label

End Class
