''' <summary>
''' Checks UpdateTopicText, which replaces a topic's whole text with one escaped paragraph in the
''' first paragraph's style, and FindAndReplaceStyles, which renames style 2 to 1 even where class
''' comes before id.
''' </summary>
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
        ' Repeating the same update on its own output reports Updated as False.
        TopicsXML.UpdateTopicText(Xml, "New & text", Updated)
        Assert.False(Updated)
    End Sub

    <Fact>
    Public Sub FindAndReplaceStylesRenamesAParagraphStyleWhoseIdIsNotItsFirstAttribute()
        Dim Output As String = Nothing
        Dim Found As Boolean
        Dim Count As Integer

        Styles.FindAndReplaceStyles(True, "<Text><p class=""x"" id=""2"">A</p><p id=""2"">B</p></Text>", Output, "PARA", "2", False, "1", "", False, False, Found, Count)

        Assert.Equal("<Text><p class=""x"" id=""1"">A</p><p id=""1"">B</p></Text>", Output)
        ' Count tallies each renamed paragraph.
        Assert.Equal(2, Count)
    End Sub

End Class
