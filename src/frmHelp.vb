''' <summary>
''' Help window of the plug-in: its link opens the help pages.
''' </summary>
Public Class frmHelp

    Private Sub lnkHelp_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHelp.LinkClicked
        Help.LaunchHelp(CommonSysVars.HELP_URL, "")
    End Sub

End Class
