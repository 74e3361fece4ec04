Imports AuthorIT.API

Public Class LicenceTests
    Inherits PluginTest

    <Fact>
    Public Sub CheckLicenceRefusesTheKeyShowsTheLicenceDialogAndReturnsFalseWhenCancelled()
        Dim Context = LoggedIn(WriteLibrary())
        ' A licence with an empty key and the folder for this library.
        Dim ApplicationLicence As New Licence("", GetLicenceFolder(Context))
        Dim Result As Boolean = True

        Dim Seen = Answering(Sub() Result = General.CheckLicence(Context, ApplicationLicence),
                             Reply(DialogResult.OK),
                             Sub(f)
                                 DirectCast(f, dlgLicence).txtKey.Text = "KEY-1"
                                 DirectCast(f, dlgLicence).OK_Button.PerformClick()
                             End Sub,
                             Reply(DialogResult.OK),
                             Reply(DialogResult.Cancel))
        ' Message, licence dialog (a key entered), message, licence dialog (cancelled).

        Assert.False(Result)
        ' The key typed in the dialog is kept as entered, even though it is refused.
        Assert.Equal("KEY-1", ApplicationLicence.KeyEncrypted)
        Assert.Equal(4, Seen.Count)
        Assert.StartsWith(sysvars.APP_NAME, Seen(0))
        Assert.StartsWith("Licence", Seen(1))
        Assert.StartsWith("Licence", Seen(3))
        ' A failed check leaves the progress window's Close button enabled.
        Assert.True(General.ProgressForm.btnClose.Enabled)
    End Sub

End Class
