''' <summary>
''' Dialog that edits the user and password of an OdbcSelectedKey given to its constructor,
''' prefilling both boxes from it. Pressing OK with an empty username shows a warning and sets
''' DialogResult to None so a modal dialog stays open. Otherwise both texts are written to the
''' stored key. Cancel changes nothing.
''' </summary>
Public Class UsernamePassword

    Private myOdbcKey As OdbcSelectedKey

    Public Sub New(ByRef odbcKey As OdbcSelectedKey)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        myOdbcKey = odbcKey
        TextBoxUsername.Text = myOdbcKey.user
        If myOdbcKey.password <> "" Then
            TextBoxPassword.Text = myOdbcKey.password
        End If

    End Sub

    Private Sub ButtonOk_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOk.Click

        If TextBoxUsername.Text = "" Then
            MsgBox("E' necessario fornire Username e Password validi!", MsgBoxStyle.Exclamation)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        Else
            myOdbcKey.user = TextBoxUsername.Text
            myOdbcKey.password = TextBoxPassword.Text
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click

    End Sub
End Class
