''' <summary>
''' Program options that every command reads: the log folder, whether the log is cleared at the
''' start of a command, and the debug level. OK saves them; Cancel changes nothing.
''' </summary>
Public Class dlgOptions

    Private Sub dlgOptions_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        txtLogFolder.Text = My.Settings.LogFileFolderV2
        chkClearLogFile.Checked = My.Settings.ClearLogFile
        cmbDebugLevel.Text = My.Settings.DebugLevel
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        dlgLogFolderBrowser.SelectedPath = txtLogFolder.Text
        If dlgLogFolderBrowser.ShowDialog() = DialogResult.OK Then
            txtLogFolder.Text = dlgLogFolderBrowser.SelectedPath
        End If
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' The debug level is a number or empty; empty leaves each command's DEBUG_LEVEL as it is.
        If cmbDebugLevel.Text <> "" And Not IsNumeric(cmbDebugLevel.Text) Then
            MsgBox("Debug level must be a number.", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            Exit Sub
        End If
        My.Settings.LogFileFolderV2 = txtLogFolder.Text
        My.Settings.ClearLogFile = chkClearLogFile.Checked
        My.Settings.DebugLevel = cmbDebugLevel.Text
        My.Settings.Save()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
