<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep6_RIC
    Inherits UserControl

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
        Me.cmdDuplicaRIC = New System.Windows.Forms.Button()
        Me.cmdAnnullaRIC = New System.Windows.Forms.Button()
        Me.cmdSalvaRIC = New System.Windows.Forms.Button()
        Me.cmdCaricaRIC = New System.Windows.Forms.Button()
        Me.dgRicette = New System.Windows.Forms.DataGridView()
        Me.lblRICHelp_COL = New System.Windows.Forms.Label()
        Me.lblRICHelp = New System.Windows.Forms.Label()
        CType(Me.dgRicette, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdDuplicaRIC
        '
        Me.cmdDuplicaRIC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDuplicaRIC.Location = New System.Drawing.Point(243, 390)
        Me.cmdDuplicaRIC.Name = "cmdDuplicaRIC"
        Me.cmdDuplicaRIC.Size = New System.Drawing.Size(174, 39)
        Me.cmdDuplicaRIC.TabIndex = 17
        Me.cmdDuplicaRIC.Text = "Duplica"
        Me.cmdDuplicaRIC.UseVisualStyleBackColor = True
        Me.cmdDuplicaRIC.Visible = False
        '
        'cmdAnnullaRIC
        '
        Me.cmdAnnullaRIC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAnnullaRIC.Location = New System.Drawing.Point(661, 390)
        Me.cmdAnnullaRIC.Name = "cmdAnnullaRIC"
        Me.cmdAnnullaRIC.Size = New System.Drawing.Size(174, 39)
        Me.cmdAnnullaRIC.TabIndex = 16
        Me.cmdAnnullaRIC.Text = "Annulla modifiche"
        Me.cmdAnnullaRIC.UseVisualStyleBackColor = True
        '
        'cmdSalvaRIC
        '
        Me.cmdSalvaRIC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvaRIC.Location = New System.Drawing.Point(35, 390)
        Me.cmdSalvaRIC.Name = "cmdSalvaRIC"
        Me.cmdSalvaRIC.Size = New System.Drawing.Size(174, 39)
        Me.cmdSalvaRIC.TabIndex = 15
        Me.cmdSalvaRIC.Text = "Salva"
        Me.cmdSalvaRIC.UseVisualStyleBackColor = True
        '
        'cmdCaricaRIC
        '
        Me.cmdCaricaRIC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCaricaRIC.Location = New System.Drawing.Point(451, 390)
        Me.cmdCaricaRIC.Name = "cmdCaricaRIC"
        Me.cmdCaricaRIC.Size = New System.Drawing.Size(174, 39)
        Me.cmdCaricaRIC.TabIndex = 14
        Me.cmdCaricaRIC.Text = "Carica"
        Me.cmdCaricaRIC.UseVisualStyleBackColor = True
        Me.cmdCaricaRIC.Visible = False
        '
        'dgRicette
        '
        Me.dgRicette.AllowUserToDeleteRows = False
        Me.dgRicette.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgRicette.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgRicette.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgRicette.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRicette.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgRicette.Location = New System.Drawing.Point(35, 115)
        Me.dgRicette.Name = "dgRicette"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgRicette.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgRicette.Size = New System.Drawing.Size(800, 250)
        Me.dgRicette.TabIndex = 13
        '
        'lblRICHelp_COL
        '
        Me.lblRICHelp_COL.AutoSize = True
        Me.lblRICHelp_COL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRICHelp_COL.Location = New System.Drawing.Point(35, 70)
        Me.lblRICHelp_COL.Name = "lblRICHelp_COL"
        Me.lblRICHelp_COL.Size = New System.Drawing.Size(49, 16)
        Me.lblRICHelp_COL.TabIndex = 46
        Me.lblRICHelp_COL.Text = "Label1"
        '
        'lblRICHelp
        '
        Me.lblRICHelp.AutoSize = True
        Me.lblRICHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRICHelp.Location = New System.Drawing.Point(35, 25)
        Me.lblRICHelp.Name = "lblRICHelp"
        Me.lblRICHelp.Size = New System.Drawing.Size(49, 16)
        Me.lblRICHelp.TabIndex = 45
        Me.lblRICHelp.Text = "Label1"
        '
        'ucStep6_RIC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblRICHelp_COL)
        Me.Controls.Add(Me.lblRICHelp)
        Me.Controls.Add(Me.cmdDuplicaRIC)
        Me.Controls.Add(Me.cmdAnnullaRIC)
        Me.Controls.Add(Me.cmdSalvaRIC)
        Me.Controls.Add(Me.cmdCaricaRIC)
        Me.Controls.Add(Me.dgRicette)
        Me.Name = "ucStep6_RIC"
        Me.Size = New System.Drawing.Size(870, 440)
        CType(Me.dgRicette, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdDuplicaRIC As System.Windows.Forms.Button
    Friend WithEvents cmdAnnullaRIC As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaRIC As System.Windows.Forms.Button
    Friend WithEvents cmdCaricaRIC As System.Windows.Forms.Button
    Friend WithEvents dgRicette As System.Windows.Forms.DataGridView
    Friend WithEvents lblRICHelp_COL As System.Windows.Forms.Label
    Friend WithEvents lblRICHelp As System.Windows.Forms.Label

End Class
