<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardFormBase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardFormBase))
        Me.RadBtn_Next = New System.Windows.Forms.Button
        Me.RadBtn_Cancel = New System.Windows.Forms.Button
        Me.RadBtn_Finish = New System.Windows.Forms.Button
        Me.RadBtn_Previous = New System.Windows.Forms.Button
        Me.pnlSetupWizardFormButtom = New System.Windows.Forms.Panel
        Me.RadBtn_Help = New System.Windows.Forms.Button
        Me.mainPanel = New System.Windows.Forms.Panel
        Me.pnlSetupWizardFormButtom.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadBtn_Next
        '
        resources.ApplyResources(Me.RadBtn_Next, "RadBtn_Next")
        Me.RadBtn_Next.Name = "RadBtn_Next"
        '
        'RadBtn_Cancel
        '
        resources.ApplyResources(Me.RadBtn_Cancel, "RadBtn_Cancel")
        Me.RadBtn_Cancel.Name = "RadBtn_Cancel"
        '
        'RadBtn_Finish
        '
        resources.ApplyResources(Me.RadBtn_Finish, "RadBtn_Finish")
        Me.RadBtn_Finish.Name = "RadBtn_Finish"
        '
        'RadBtn_Previous
        '
        resources.ApplyResources(Me.RadBtn_Previous, "RadBtn_Previous")
        Me.RadBtn_Previous.Name = "RadBtn_Previous"
        '
        'pnlSetupWizardFormButtom
        '
        Me.pnlSetupWizardFormButtom.BackColor = System.Drawing.Color.Transparent
        Me.pnlSetupWizardFormButtom.Controls.Add(Me.RadBtn_Help)
        Me.pnlSetupWizardFormButtom.Controls.Add(Me.RadBtn_Cancel)
        Me.pnlSetupWizardFormButtom.Controls.Add(Me.RadBtn_Next)
        Me.pnlSetupWizardFormButtom.Controls.Add(Me.RadBtn_Previous)
        Me.pnlSetupWizardFormButtom.Controls.Add(Me.RadBtn_Finish)
        resources.ApplyResources(Me.pnlSetupWizardFormButtom, "pnlSetupWizardFormButtom")
        Me.pnlSetupWizardFormButtom.Name = "pnlSetupWizardFormButtom"
        '
        'RadBtn_Help
        '
        resources.ApplyResources(Me.RadBtn_Help, "RadBtn_Help")
        Me.RadBtn_Help.Name = "RadBtn_Help"
        Me.RadBtn_Help.UseVisualStyleBackColor = True
        '
        'mainPanel
        '
        resources.ApplyResources(Me.mainPanel, "mainPanel")
        Me.mainPanel.Name = "mainPanel"
        '
        'WizardFormBase
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.pnlSetupWizardFormButtom)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WizardFormBase"
        Me.pnlSetupWizardFormButtom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadBtn_Next As System.Windows.Forms.Button
    Friend WithEvents RadBtn_Cancel As System.Windows.Forms.Button
    Friend WithEvents RadBtn_Finish As System.Windows.Forms.Button
    Friend WithEvents RadBtn_Previous As System.Windows.Forms.Button
    Friend WithEvents pnlSetupWizardFormButtom As System.Windows.Forms.Panel
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Friend WithEvents RadBtn_Help As System.Windows.Forms.Button

End Class
