''' <summary>
''' Dialog where the user picks a machine from a combo filled from tPrRisorsa. OK or Cancel closes
''' it and reports the choice through DialogResult.
''' </summary>
Public Class dlgCopiaSuMacchina

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmbMacchine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMacchine.SelectedIndexChanged
        ' OK becomes usable once a machine is selected in the combo.
        OK_Button.Enabled = True
    End Sub

    Private Sub dlgCopiaSuMacchina_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo lists the Descrizione values of tPrRisorsa, with ID as each entry's value.
        commonFunc.FillCombo(cmbMacchine, "tPrRisorsa", "Descrizione", "ID", "Macchina")
        ' Settare captions sui control
        Me.Text = commonFunc.SetCaptions(Me)
    End Sub

End Class
