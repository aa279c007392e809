''' <summary>
''' Copies the licence held in info into the text boxes each time the form is activated, showing a
''' label instead of numbers where validity days or the OEE count is -1; the close button returns
''' Cancel.
''' </summary>
Public Class dlgInfoLic
    ''' <summary>
    ''' The caller must set this before showing the form, because the Activated handler reads it
    ''' without a null check.
    ''' </summary>
    Public info As Licensing.cLicenza

    Private Sub cmdChiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChiudi.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgInfoLic_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtAnno.Text = info.Anno
        txtMese.Text = info.Mese
        txtGiorno.Text = info.Giorno
        If info.GiorniValidita = -1 Then
            txtGGValidita.Text = ""
            txtGGValidita.Enabled = False
            lblNoScadenza.Visible = True
        Else
            txtGGValidita.Text = info.GiorniValidita
            lblNoScadenza.Visible = False
        End If

        ' An OEE count of -1 also blanks the state count.
        If CInt(info.NumeroOEE) = -1 Then
            txtNumOEE.Text = ""
            txtNumOEE.Enabled = False
            txtNumStati.Text = ""
            txtNumStati.Enabled = False
            lblUnlimited.Visible = True
        Else
            txtNumOEE.Text = info.NumeroOEE
            txtNumStati.Text = info.NumeroStati
            lblUnlimited.Visible = False
        End If

        txtPar01.Text = info.ParametroINT
        txtPar02.Text = info.ParametroSTR
        ' The licence object builds the caption from this form.
        Me.Text = info.SetCaptionsForm(Me)

    End Sub
End Class
