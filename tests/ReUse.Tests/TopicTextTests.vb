Public Class TopicTextTests
    Inherits PluginTest

    <Fact>
    Public Sub UpdateTopicTextReplacesTheTextAndKeepsTheFirstParagraphStyle()
        Dim Path = WriteLibrary(TopicJson(103, "Old", "<Text><p id=""2"">Old <cs id=""11"">text</cs></p><p id=""1"">More</p></Text>"))
        Dim Xml = StoredText(Path, 103)
        Dim Updated As Boolean

        TopicsXML.UpdateTopicText(Xml, "New & text", Updated)

        Assert.Equal("<Text><p id=""2"">New &amp; text</p></Text>", Xml)
        Assert.True(Updated)
        TopicsXML.UpdateTopicText(Xml, "New & text", Updated)
        Assert.False(Updated)
    End Sub

End Class
