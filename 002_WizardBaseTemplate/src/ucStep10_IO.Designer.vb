<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep10_IO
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cmbIOMacc = New System.Windows.Forms.ComboBox
        Me.cmdIOAnnulla = New System.Windows.Forms.Button
        Me.cmdIOCarica = New System.Windows.Forms.Button
        Me.dgIO = New System.Windows.Forms.DataGridView
        Me.lblSelMac = New System.Windows.Forms.Label
        Me.lblIOHelp_COL = New System.Windows.Forms.Label
        Me.lblIOHelp = New System.Windows.Forms.Label
        CType(Me.dgIO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbIOMacc
        '
        Me.cmbIOMacc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIOMacc.FormattingEnabled = True
        Me.cmbIOMacc.Location = New System.Drawing.Point(35, 65)
        Me.cmbIOMacc.Name = "cmbIOMacc"
        Me.cmbIOMacc.Size = New System.Drawing.Size(253, 24)
        Me.cmbIOMacc.TabIndex = 33
        '
        'cmdIOAnnulla
        '
        Me.cmdIOAnnulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIOAnnulla.Location = New System.Drawing.Point(661, 390)
        Me.cmdIOAnnulla.Name = "cmdIOAnnulla"
        Me.cmdIOAnnulla.Size = New System.Drawing.Size(174, 39)
        Me.cmdIOAnnulla.TabIndex = 32
        Me.cmdIOAnnulla.Text = "Annulla modifiche"
        Me.cmdIOAnnulla.UseVisualStyleBackColor = True
        '
        'cmdIOCarica
        '
        Me.cmdIOCarica.Location = New System.Drawing.Point(35, 390)
        Me.cmdIOCarica.Name = "cmdIOCarica"
        Me.cmdIOCarica.Size = New System.Drawing.Size(174, 39)
        Me.cmdIOCarica.TabIndex = 31
        Me.cmdIOCarica.Text = "Carica"
        Me.cmdIOCarica.UseVisualStyleBackColor = True
        Me.cmdIOCarica.Visible = False
        '
        'dgIO
        '
        Me.dgIO.AllowUserToDeleteRows = False
        Me.dgIO.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgIO.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgIO.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgIO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgIO.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgIO.Location = New System.Drawing.Point(35, 140)
        Me.dgIO.Name = "dgIO"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgIO.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgIO.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgIO.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgIO.Size = New System.Drawing.Size(800, 235)
        Me.dgIO.TabIndex = 30
        '
        'lblSelMac
        '
        Me.lblSelMac.AutoSize = True
        Me.lblSelMac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelMac.Location = New System.Drawing.Point(300, 68)
        Me.lblSelMac.Name = "lblSelMac"
        Me.lblSelMac.Size = New System.Drawing.Size(155, 16)
        Me.lblSelMac.TabIndex = 34
        Me.lblSelMac.Text = "Selezionare la macchina"
        '
        'lblIOHelp_COL
        '
        Me.lblIOHelp_COL.AutoSize = True
        Me.lblIOHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIOHelp_COL.Location = New System.Drawing.Point(35, 100)
        Me.lblIOHelp_COL.Name = "lblIOHelp_COL"
        Me.lblIOHelp_COL.Size = New System.Drawing.Size(96, 16)
        Me.lblIOHelp_COL.TabIndex = 42
        Me.lblIOHelp_COL.Text = "Testo Colonna"
        '
        'lblIOHelp
        '
        Me.lblIOHelp.AutoSize = True
        Me.lblIOHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIOHelp.Location = New System.Drawing.Point(35, 23)
        Me.lblIOHelp.Name = "lblIOHelp"
        Me.lblIOHelp.Size = New System.Drawing.Size(43, 16)
        Me.lblIOHelp.TabIndex = 41
        Me.lblIOHelp.Text = "Testo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ucStep10_IO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblIOHelp_COL)
        Me.Controls.Add(Me.lblIOHelp)
        Me.Controls.Add(Me.lblSelMac)
        Me.Controls.Add(Me.cmbIOMacc)
        Me.Controls.Add(Me.cmdIOAnnulla)
        Me.Controls.Add(Me.cmdIOCarica)
        Me.Controls.Add(Me.dgIO)
        Me.Name = "ucStep10_IO"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgIO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbIOMacc As System.Windows.Forms.ComboBox
    Friend WithEvents cmdIOAnnulla As System.Windows.Forms.Button
    Friend WithEvents cmdIOCarica As System.Windows.Forms.Button
    Friend WithEvents dgIO As System.Windows.Forms.DataGridView
    Friend WithEvents lblSelMac As System.Windows.Forms.Label
    Friend WithEvents lblIOHelp_COL As System.Windows.Forms.Label
    Friend WithEvents lblIOHelp As System.Windows.Forms.Label
End Class
