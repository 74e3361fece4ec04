''' <summary>
''' Asks for a licence key after CheckLicence refuses one. OK saves the key to My.Settings.Key,
''' which CheckLicence then tries; Cancel returns Cancel.
''' </summary>
Public Class dlgLicence

    Private Sub dlgLicence_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        txtKey.Text = My.Settings.Key
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        My.Settings.Key = Trim(txtKey.Text)
        My.Settings.Save()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
