Imports AuthorIT.API
Imports AuthorIT.API.Services
Imports AuthorIT.Extensibility
Imports Newtonsoft.Json

Public Class FavouritesTests
    Inherits PluginTest

    <Fact>
    Public Sub FavouritesWindowAddsTypedCodesToTheSelectedFolderAndInsertsThroughTheProxy()
        Dim Path = WriteLibrary()
        ' Favourites persist in the settings, so they are cleared to keep earlier runs out of the
        ' saved JSON.
        aitextraspi_reuse.My.MySettings.Default.Favourites = ""
        Dim Proxy As New AitApplicationProxy()
        Dim Inserted As New List(Of TextInsertArgs)
        AddHandler Proxy.TextInserted, Sub(a) Inserted.Add(a)
        Dim Context As New ApplicationContext(Configs(Path))
        Dim Form As New frmFavourites With {
            ._proxy = Proxy, .libraryConfigList = Configs(Path),
            .response = Context.GetServiceInstance(Of Authentication)().Login("MainLibrary", "admin", ""),
            .Username = "admin", .Password = "", .IsTrial = False,
            .LibraryName = Context.GetServiceInstance(Of Library)().GetInformation().Name}
        Try
            Form.Show()
            Form.btnAddFolder.PerformClick()
            ' 101 exists, 999 does not, and the third code is a special entry.
            Form.txtTopicsToEmbed.Text = "101, 999, <AutoEmbedTopics>"
            ' Each dialog shown is answered in turn by the replies given, and one string per
            ' dialog is returned.
            Dim Seen = Answering(Sub() Form.btnAdd.PerformClick(), Reply(DialogResult.OK))

            Assert.StartsWith(sysvars.APP_NAME, Assert.Single(Seen))
            ' Only the code that could not be added stays in the box.
            Assert.Equal("999", Form.txtTopicsToEmbed.Text)
            ' Node 1 is the folder just added, after "My favourites".
            Dim Folder = Form.treAitObjects.Nodes(1)
            Assert.Equal({"First (101) [Embed]", "<AutoEmbedTopics>"}, Folder.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Dim Saved = JsonConvert.DeserializeObject(Of Dictionary(Of String, List(Of AitObjects)))(aitextraspi_reuse.My.MySettings.Default.Favourites)("Test Library")
            ' Favourites are stored by library name, and the special entry is saved with ID 0.
            Assert.Equal({"1:My favourites", "2:New folder", "101:First", "0:<AutoEmbedTopics>"}, Saved.Select(Function(o) o.ObjectID & ":" & o.Description))
            Assert.Equal({2, 2}, Saved.Skip(2).Select(Function(o) o.FolderID))

            Form.treAitObjects.SelectedNode = Folder.Nodes(0)
            Form.btnInsert.PerformClick()
            ' After the toggle, inserting asks through frmInsertFavourite, where "insert as text"
            ' is chosen.
            Form.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.PerformClick()
            Seen = Answering(Sub() Form.btnInsert.PerformClick(),
                             Sub(f) DirectCast(f, frmInsertFavourite).btnInsertAsText.PerformClick())

            Assert.StartsWith("WARNING: Topic contains", Assert.Single(Seen))
            ' The first insert embeds 101 and the second pastes it as text (TopicPaste True).
            Assert.Equal({"101 TopicNode False", "101 TopicNode True"}, Inserted.Select(Function(a) a.ObjectID & " " & a.ObjectType.ToString & " " & a.TopicPaste))
            ' The node label follows the mode now set.
            Assert.Equal("First (101) [Paste]", Folder.Nodes(0).Text)
        Finally
            Form.Dispose()
        End Try
    End Sub

End Class
