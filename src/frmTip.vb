''' <summary>
''' Tip dialog that saves to settings whether tips should show again, as the inverse of the
''' don't-show checkbox, both on the close button and whenever the form closes.
''' </summary>
Public Class frmTip

    Private Sub frmTip_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        My.Settings.DefShowTip2 = Not (chkDontShow.Checked)
        My.Settings.Save()
    End Sub

    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        My.Settings.DefShowTip2 = Not (chkDontShow.Checked)
        My.Settings.Save()

        Me.Close()
    End Sub

    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

End Class
