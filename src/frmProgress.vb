''' <summary>
''' The progress window of every command: the log lines arrive in txtLog (Logs appends to it).
''' btnClose stays disabled while a command runs; the command enables it when it ends.
''' </summary>
Public Class frmProgress

    ''' <summary>
    ''' Hides rather than closes, so the log window can be opened again.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Hide()
    End Sub

End Class
