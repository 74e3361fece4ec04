''' <summary>
''' Collects find-and-replace topic entries for the auto-embed topics in a dialog. The OK button
''' checks that the replace box is not blank, then shows the shared progress form and closes with an
''' OK result. Cancel only hides the form.
''' </summary>
Public Class frmFindAndReplaceAutoEmbedTopics

    Public LibraryVariables As Dictionary(Of Integer, AuthorIT.API.Dto.Variable)
    Public LibraryVariablesList As Dictionary(Of Integer, String)
    Public LibraryVariablesExlFileObjectsList As Dictionary(Of Integer, String)
    Public ListOfValues As List(Of String)
    Private Sub frmFindAndReplaceAutoEmbedTopics_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Function ValidateForm() As Boolean
        Dim FormIsValid As Boolean = False

        If Trim(txtReplaceObjects.Text) = "" Then
            MsgBox("Find and Replace topics must be entered.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            FormIsValid = True
        End If

        Return FormIsValid
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        If ValidateForm() Then
            ' Disabled before showing so the progress form can't be closed while work runs.
            ' GetAutoEmedVariable turns it back on when it reports an error.
            General.ProgressForm.btnClose.Enabled = False
            General.ProgressForm.Show()
            General.ProgressForm.Focus()

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ' Setting None keeps a modal dialog open so the user can correct the entry.
            Me.DialogResult = DialogResult.None
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub txtReplaceTopic_TextChanged(sender As Object, e As EventArgs)

    End Sub

End Class
