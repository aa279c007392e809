' Lets the user enter a license key and installs it. The OK handler validates the key through the
' cLicenza instance and shows a message for the parser's result code. On success, it writes the
' key as a static license, asking first when a valid one is already installed. An invalid key
' clears the text box and keeps the dialog open.
Imports System.io
Imports Licensing

Partial Public Class dlgLicenza
    ''' <summary>
    ''' Must be assigned before the dialog is shown, since Load and OK both call into it.
    ''' </summary>
    Public tmpLic As Licensing.cLicenza

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim j As Integer
        Dim s As String

        s = ""

        j = tmpLic.ParseOEELicense(txtLicenseKEY.Text)

        Select Case j
            Case 0
                lblMessaggio.Text = ""
            Case 1
                lblMessaggio.Text = "Lunghezza chiave errata"
            Case 2, 3
                lblMessaggio.Text = "Chiave non valida"
            Case Else
                lblMessaggio.Text = "Errore sconosciuto"
        End Select

        ' The dialog closes with OK even if overwriting is declined or the write fails; s then
        ' holds the error text shown.
        If j = 0 Then
            If tmpLic.CheckLicenseStatus = 0 Then
                If MsgBox("Una licenza valida è già installata. Si desidera sovrascriverla con questa?", vbQuestion + vbYesNo) = vbYes Then
                    If Not tmpLic.ScriviLicenzaStatica(txtLicenseKEY.Text, "trk2", s) Then
                        MsgBox(s)
                    End If
                End If
            Else
                If Not tmpLic.ScriviLicenzaStatica(txtLicenseKEY.Text, "trk2", s) Then
                    MsgBox(s)
                End If
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Me.txtLicenseKEY.Text = ""
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
        lblMessaggio.Text = ""
    End Sub

    Private Sub dlgLicenza_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblMessaggio.Text = ""
        Me.Text = tmpLic.SetCaptionsForm(Me)


    End Sub

End Class
