' Dialog that pastes a topic into the open topic as text, using the application proxy. The caller
' sets the proxy and the topic ID first. The insert button sends the paste request and then closes
' the dialog, while cancel closes it without inserting.
Imports AuthorIT.API
Imports AuthorIT.Extensibility

Public Class frmInsertFavourite

    ''' <summary>
    ''' The caller must set both public fields before the insert button is used, because its handler
    ''' reads both.
    ''' </summary>
    Public _proxy As AitApplicationProxy
    Public TopicObjectIDToInsert As Integer

    Private Sub btnInsertAsText_Click(sender As System.Object, e As System.EventArgs) Handles btnInsertAsText.Click
        Dim popupText As New AuthorIT.Extensibility.TextInsertArgs()

        Try
            Logs.WriteLogDebug(1, "Inserting object into topic: " & TopicObjectIDToInsert)
            Logs.WriteLogDebug(1, "Pasting topic as text using pop up window method: " & TopicObjectIDToInsert)

            popupText.InsertParagraph = False
            popupText.ObjectID = TopicObjectIDToInsert
            popupText.ObjectType = AuthorIT.Extensibility.AitObjectType.TopicNode

            popupText.TopicPaste = True
            popupText.SelectionBehaviour = SelectionBehaviour.SelectionAfterInserted

            _proxy.InsertText(popupText)

            Me.Hide()
            Me.Close()
        Catch ex As Exception
            ' On failure the error is only logged and the dialog stays open, so the user can retry
            ' or cancel.
            Logs.WriteLogDebugWithException(1, "ERROR: Could not insert object  into topic.", ex)

        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Help.LaunchHelp(CommonSysVars.HELP_URL & "aitextrapi-favourites-paste-as-text", "Visit our website:")
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
        Me.Close()

    End Sub

    Private Sub frmInsertFavourite_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.btnInsertAsText.Select()

    End Sub
End Class
