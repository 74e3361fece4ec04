Imports AuthorIT.API.Services

''' <summary>
''' The commands that work on the trefs in a topic's text: find them, split paragraphs into
''' topics, resolve them, and convert them to placeholders and back.
''' </summary>
Public Class EmbeddedTopicsTests
    Inherits PluginTest

    ''' <summary>
    ''' xUnit creates a new class instance for each Fact, so each test gets its own plug-in.
    ''' </summary>
    Private ReadOnly Plugin As aitextrapi_reuse = NewPlugin()

    <Fact>
    Public Sub GoGetEmbeddedTopicsListsTrefIdsInOrder()
        ' Topic 103 refers to 102 once and to 101 twice, so the expected list keeps document order
        ' and the repeated ID.
        Dim Path = WriteLibrary(TopicJson(103, "Container", "<Text><p id=""1""><tref id=""102"" /></p><p id=""1"">See <tref id=""101"" /> and <tref id=""101"" /></p></Text>"))
        Dim Found As String = Nothing

        ' Found starts as Nothing and receives the comma-joined IDs through the last argument.
        Plugin.GoGetEmbeddedToipcs(Service(Of Topic)(Path), Service(Of ObjectCommon)(Path).GetObjectBrief(103), Found)

        Assert.Equal("102,101,101", Found)
    End Sub

    <Fact>
    Public Sub GoSplitTopicMakesATopicPerParagraphAndReusesAMatchingTopic()
        ' The three paragraphs are style 2 "Alpha, one.", an empty style-1 paragraph and a style-1
        ' paragraph matching topic 104, whose text differs only in case and punctuation.
        Dim Original = "<Text><p id=""2"">Alpha, one.</p><p id=""1""></p><p id=""1"">Reused para</p></Text>"
        Dim Path = WriteLibrary(TopicJson(103, "Container", Original) & "," & TopicJson(104, "Reused para", "<Text><p id=""1"">REUSED-PARA.</p></Text>"))
        Dim NewTopics As String = Nothing

        Plugin.GoSplitTopic(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Service(Of ObjectCommon)(Path).GetObjectBrief(103), 1, NewTopics)

        ' "Alpha, one." gets 105, one more than the highest ID in the library, and the last
        ' paragraph reuses 104. The empty paragraph adds nothing.
        Assert.Equal("105,104", NewTopics)
        Dim Created = Service(Of Topic)(Path).Get(105)
        Assert.Equal("Alpha, one.|Alpha, one.|Alpha, one.", Created.Description & "|" & Created.PrintHeading & "|" & Created.WebHeading)
        ' The new topic holds only its own paragraph, and that paragraph keeps its style.
        Assert.Equal("<Text><p id=""2"">Alpha, one.</p></Text>", StoredText(Path, 105))
        ' Splitting leaves the container's text unchanged.
        Assert.Equal(Original, StoredText(Path, 103))
        ' No topic was created for the empty paragraph.
        Assert.False(Service(Of ObjectCommon)(Path).CheckExists(106))
    End Sub

    <Fact>
    Public Sub GoResolveEmbeddedTopicsPutsTheEmbeddedParagraphsInPlaceOfTheTrefs()
        ' 104 holds two style-2 paragraphs, and 101, referred to inside running text, comes from
        ' the base library.
        Dim Path = WriteLibrary(TopicJson(103, "Container", "<Text><p id=""1""><tref id=""104"" /></p><p id=""1"">Before <tref id=""101"" /> after</p></Text>") & "," &
                                TopicJson(104, "Two paras", "<Text><p id=""2"">A</p><p id=""2"">B</p></Text>"))
        Dim Count = 0

        Plugin.GoResolveEmbeddedTopics(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Service(Of ObjectCommon)(Path).GetObjectBrief(103), 1, Count)

        ' A tref alone in its paragraph is replaced by the paragraphs, the last taking the
        ' paragraph's style; a tref inside text goes, and the paragraphs go before its paragraph.
        Assert.Equal("<Text><p id=""2"">A</p><p id=""1"">B</p><p id=""2"">First text</p><p id=""1"">Before  after</p></Text>", StoredText(Path, 103))
        ' Count rises by one per topic changed, not per tref.
        Assert.Equal(1, Count)
    End Sub

    <Fact>
    Public Sub ConvertEmbeddedTopicsToPlaceholdersAndBackRoundTrips()
        Dim Original = "<Text><p id=""1""><tref id=""101"" /></p><p id=""1"">See <tref id=""102"" /> here</p></Text>"
        Dim Path = WriteLibrary(TopicJson(103, "Container", Original))
        Dim Count = 0
        Dim Brief = Service(Of ObjectCommon)(Path).GetObjectBrief(103)

        Plugin.GoConvertEmbeddedToPlaceholders(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Brief, 1, Count)
        ' Each tref becomes the text [[e:ID]] where it stood.
        Assert.Equal("<Text><p id=""1"">[[e:101]]</p><p id=""1"">See [[e:102]] here</p></Text>", StoredText(Path, 103))
        Assert.Equal(1, Count)

        Plugin.GoConvertPlaceholdersToEmbedded(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Brief, 1, Count)
        Assert.Equal(Original, StoredText(Path, 103))
        ' Count is not reset by the call: it goes from 1 to 2 for the second change.
        Assert.Equal(2, Count)

        ' A topic without trefs or placeholders is not saved or counted.
        Dim Plain = Service(Of ObjectCommon)(Path).GetObjectBrief(101)
        Plugin.GoConvertEmbeddedToPlaceholders(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Plain, 1, Count)
        Plugin.GoConvertPlaceholdersToEmbedded(Service(Of ObjectCommon)(Path), Service(Of Topic)(Path), Plain, 1, Count)
        Assert.Equal(2, Count)
    End Sub

    <Fact>
    Public Sub CleanTextDropsSpacesAndPunctuationAndUpperCases()
        ' Only letters and digits are kept, in upper case, so "1-2" becomes "12".
        Assert.Equal("SAVEANDEXITNOW12OK", Plugin.CleanText("Save & exit, now: 1-2; ok."))
    End Sub

End Class
