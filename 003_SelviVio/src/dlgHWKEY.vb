''' <summary>
''' Shows the hardware key that fLicenzaRuntime puts into txtHWKEY, read-only so it can be
''' selected and copied.
''' </summary>
Partial Public Class dlgHWKEY

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
