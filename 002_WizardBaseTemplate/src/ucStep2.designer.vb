<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStep2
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

    'NOTA: la procedura riportata di seguito è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.OdbcNameComboBox = New System.Windows.Forms.ComboBox
        Me.btnNewODBC = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SqlInstancesComboBox = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.trustedCheckBox = New System.Windows.Forms.CheckBox
        Me.usernameTextBox = New System.Windows.Forms.TextBox
        Me.passwordTextBox = New System.Windows.Forms.TextBox
        Me.LabelUsername = New System.Windows.Forms.Label
        Me.LabelPassword = New System.Windows.Forms.Label
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Step2"
        Me.Label1.Visible = False
        '
        'OdbcNameComboBox
        '
        Me.OdbcNameComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OdbcNameComboBox.FormattingEnabled = True
        Me.OdbcNameComboBox.Location = New System.Drawing.Point(159, 28)
        Me.OdbcNameComboBox.Name = "OdbcNameComboBox"
        Me.OdbcNameComboBox.Size = New System.Drawing.Size(426, 33)
        Me.OdbcNameComboBox.TabIndex = 4
        Me.OdbcNameComboBox.Visible = False
        '
        'btnNewODBC
        '
        Me.btnNewODBC.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewODBC.Location = New System.Drawing.Point(591, 28)
        Me.btnNewODBC.Name = "btnNewODBC"
        Me.btnNewODBC.Size = New System.Drawing.Size(203, 33)
        Me.btnNewODBC.TabIndex = 5
        Me.btnNewODBC.Text = "Crea Nuovo ODBC"
        Me.btnNewODBC.UseVisualStyleBackColor = True
        Me.btnNewODBC.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(3, 393)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(864, 20)
        Me.TextBox1.TabIndex = 7
        Me.TextBox1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(154, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 25)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Seleziona ODBC:"
        Me.Label2.Visible = False
        '
        'SqlInstancesComboBox
        '
        Me.SqlInstancesComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SqlInstancesComboBox.FormattingEnabled = True
        Me.SqlInstancesComboBox.Location = New System.Drawing.Point(159, 124)
        Me.SqlInstancesComboBox.Name = "SqlInstancesComboBox"
        Me.SqlInstancesComboBox.Size = New System.Drawing.Size(515, 24)
        Me.SqlInstancesComboBox.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(159, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Seleziona Server SQL:"
        '
        'trustedCheckBox
        '
        Me.trustedCheckBox.AutoSize = True
        Me.trustedCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trustedCheckBox.Location = New System.Drawing.Point(159, 176)
        Me.trustedCheckBox.Name = "trustedCheckBox"
        Me.trustedCheckBox.Size = New System.Drawing.Size(143, 20)
        Me.trustedCheckBox.TabIndex = 11
        Me.trustedCheckBox.Text = "Trusted Connection"
        Me.trustedCheckBox.UseVisualStyleBackColor = True
        '
        'usernameTextBox
        '
        Me.usernameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.usernameTextBox.Location = New System.Drawing.Point(159, 256)
        Me.usernameTextBox.Name = "usernameTextBox"
        Me.usernameTextBox.Size = New System.Drawing.Size(204, 22)
        Me.usernameTextBox.TabIndex = 12
        '
        'passwordTextBox
        '
        Me.passwordTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.passwordTextBox.Location = New System.Drawing.Point(470, 256)
        Me.passwordTextBox.Name = "passwordTextBox"
        Me.passwordTextBox.Size = New System.Drawing.Size(204, 22)
        Me.passwordTextBox.TabIndex = 14
        Me.passwordTextBox.UseSystemPasswordChar = True
        '
        'LabelUsername
        '
        Me.LabelUsername.AutoSize = True
        Me.LabelUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUsername.Location = New System.Drawing.Point(156, 228)
        Me.LabelUsername.Name = "LabelUsername"
        Me.LabelUsername.Size = New System.Drawing.Size(77, 16)
        Me.LabelUsername.TabIndex = 15
        Me.LabelUsername.Text = "User Name"
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPassword.Location = New System.Drawing.Point(467, 228)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(68, 16)
        Me.LabelPassword.TabIndex = 16
        Me.LabelPassword.Text = "Password"
        '
        'BackgroundWorker1
        '
        '
        'ucStep2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelPassword)
        Me.Controls.Add(Me.LabelUsername)
        Me.Controls.Add(Me.passwordTextBox)
        Me.Controls.Add(Me.usernameTextBox)
        Me.Controls.Add(Me.trustedCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SqlInstancesComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnNewODBC)
        Me.Controls.Add(Me.OdbcNameComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ucStep2"
        Me.Size = New System.Drawing.Size(870, 440)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OdbcNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents btnNewODBC As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SqlInstancesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents trustedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents usernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents passwordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelUsername As System.Windows.Forms.Label
    Friend WithEvents LabelPassword As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

End Class
