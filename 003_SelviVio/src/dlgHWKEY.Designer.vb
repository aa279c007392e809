<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHWKEY
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHWKEY = New System.Windows.Forms.Label()
        Me.txtHWKEY = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblHWKEY
        '
        Me.lblHWKEY.AutoSize = True
        Me.lblHWKEY.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHWKEY.Location = New System.Drawing.Point(89, 43)
        Me.lblHWKEY.Name = "lblHWKEY"
        Me.lblHWKEY.Size = New System.Drawing.Size(276, 16)
        Me.lblHWKEY.TabIndex = 0
        Me.lblHWKEY.Text = "Chiave hardware di questo computer"
        '
        'txtHWKEY
        '
        Me.txtHWKEY.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHWKEY.Location = New System.Drawing.Point(92, 69)
        Me.txtHWKEY.Name = "txtHWKEY"
        Me.txtHWKEY.ReadOnly = True
        Me.txtHWKEY.Size = New System.Drawing.Size(328, 26)
        Me.txtHWKEY.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(417, 155)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(90, 31)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "Chiudi"
        '
        'dlgHWKEY
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(518, 199)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblHWKEY)
        Me.Controls.Add(Me.txtHWKEY)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHWKEY"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Hardware Key"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHWKEY As System.Windows.Forms.Label
    Friend WithEvents txtHWKEY As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button

End Class
