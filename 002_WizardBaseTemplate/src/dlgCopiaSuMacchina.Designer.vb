<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCopiaSuMacchina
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.cmbMacchine = New System.Windows.Forms.ComboBox
        Me.lblSelCopyMac = New System.Windows.Forms.Label
        Me.lblAvviso = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(301, 191)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 25)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(387, 191)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(81, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Annulla"
        '
        'cmbMacchine
        '
        Me.cmbMacchine.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMacchine.FormattingEnabled = True
        Me.cmbMacchine.Location = New System.Drawing.Point(30, 69)
        Me.cmbMacchine.Name = "cmbMacchine"
        Me.cmbMacchine.Size = New System.Drawing.Size(233, 24)
        Me.cmbMacchine.TabIndex = 1
        '
        'lblSelCopyMac
        '
        Me.lblSelCopyMac.AutoSize = True
        Me.lblSelCopyMac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelCopyMac.Location = New System.Drawing.Point(27, 26)
        Me.lblSelCopyMac.Name = "lblSelCopyMac"
        Me.lblSelCopyMac.Size = New System.Drawing.Size(430, 16)
        Me.lblSelCopyMac.TabIndex = 2
        Me.lblSelCopyMac.Text = "Selezionare la macchina SU CUI copiare i turni della macchina corrente"
        '
        'lblAvviso
        '
        Me.lblAvviso.AutoSize = True
        Me.lblAvviso.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvviso.Location = New System.Drawing.Point(27, 120)
        Me.lblAvviso.Name = "lblAvviso"
        Me.lblAvviso.Size = New System.Drawing.Size(431, 32)
        Me.lblAvviso.TabIndex = 3
        Me.lblAvviso.Text = "ATTENZIONE: i turni definiti per la macchina QUI selezionata " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "verranno SOVRASCRITTI sen" & _
            "za possibilità di annullare."
        '
        'dlgCopiaSuMacchina
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(481, 228)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.lblAvviso)
        Me.Controls.Add(Me.lblSelCopyMac)
        Me.Controls.Add(Me.cmbMacchine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCopiaSuMacchina"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copia su macchina"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cmbMacchine As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelCopyMac As System.Windows.Forms.Label
    Friend WithEvents lblAvviso As System.Windows.Forms.Label

End Class
