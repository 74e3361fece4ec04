Imports AuthorIT.Extensibility

Public Class LoadTests

    <Fact>
    Public Sub NewPluginRegistersTheInsertFavouriteToolbarButton()
        Dim Proxy As New AitApplicationProxy()
        ' Constructing the plug-in is enough for it to register its button with the proxy.
        Dim Plugin As New aitextrapi_reuse(Proxy)

        Dim Button = Assert.Single(Proxy.ToolbarButtons)
        Assert.Equal("Insert Favourite", Button.PluginName)
        Assert.NotNull(Button.OnClick)
        Assert.NotNull(Button.IconImage)
    End Sub

End Class
