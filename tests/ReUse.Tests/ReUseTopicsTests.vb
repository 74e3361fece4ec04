Imports AuthorIT.API
Imports AuthorIT.API.Services

''' <summary>
''' A container topic's re-use list: its AutoEmbedTopics variable (Set Re-use Topics, Find and
''' replace re-use topics) and the text rebuilt from it (Apply Re-use Topics).
''' </summary>
Public Class ReUseTopicsTests
    Inherits PluginTest

    ''' <summary>
    ''' Topic 103 has one paragraph of style 1. Each test writes it into its own new library, so one
    ''' test's rebuild or save never reaches another.
    ''' </summary>
    Private Shared ReadOnly Container As String = TopicJson(103, "Container", "<Text><p id=""1"">Old text</p></Text>")

    <Fact>
    Public Sub SetReUseTopicsWindowSavesTheListWithNewRowsAsEmbed()
        Dim Path = WriteLibrary(Container, "", AutoEmbedJson(103, "P102"))
        Dim Context = LoggedIn(Path)
        Dim Form As New frmEmbedTopics With {
            .ContainerTopicID = 103, .AutoEmbedTopicsVarID = 1,
            .EmbedTopicsList = GetAutoEmbedTopicsForContainerTopic(Context.GetServiceInstance(Of ObjectCommon)(), Context.GetServiceInstance(Of Variable)(), 1,
                                                                   Context.GetServiceInstance(Of ObjectCommon)().GetObjectBrief(103), False),
            .ParaStyles = New Dictionary(Of Integer, String), .CharStyles = New Dictionary(Of Integer, String),
            .DefaultParaStyle = Context.GetServiceInstance(Of Style)().GetDefaultParagraphStyle(),
            .libraryConfigList = Configs(Path), .Username = "admin", .Password = "",
            .AutoEmbedTopicsForm = New frmAutoEmbedTopics()}
        Try
            Form.Show()
            ' Selecting the only row and choosing Embed turns P102 into E102, the first entry of
            ' the saved value.
            Form.lstviewTopics.Items(0).Selected = True
            Form.EmbedToolStripMenuItem.PerformClick()
            ' A changed action, like an added row, stops the sort, which would rebuild the rows.
            Assert.EndsWith("You can only sort an unmodified list. Close and re-open this window.",
                            Assert.Single(Answering(Sub() Form.SortAlphabeticallyToolStripMenuItem.PerformClick(), Reply(DialogResult.OK))))
            Form.lstviewTopics.SelectedItems.Clear()
            ' Both added IDs are saved as E entries after the existing row, and the P typed before
            ' 102 is not kept, giving E102,E101,E102.
            Form.txtTopicsToEmbed.Text = "101,P102"
            Form.btnAdd.PerformClick()
            ' With Update now cleared, OK saves only the list, and topic 103 keeps Old text.
            Form.chkUpdateNow.Checked = False
            Form.btnOK.PerformClick()

            Assert.Equal("E102,E101,E102", Service(Of Variable)(Path).GetAssignment(103, 1).Value)
            Assert.Equal("<Text><p id=""1"">Old text</p></Text>", StoredText(Path, 103))
        Finally
            Form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ReUseOptionsNeedTheAppendStyleOnlyWhileAppendTopicCodeIsTicked()
        ' The window needs only its two style dictionaries, which GetStyles fills from a new
        ' library with paragraph styles 1 and 2 and character style 11.
        Dim Form As New frmAutoEmbedTopics With {.FormParaStyles = New Dictionary(Of Integer, String), .FormCharStyles = New Dictionary(Of Integer, String)}
        GetStyles(Service(Of Style)(WriteLibrary()), Form.FormParaStyles, Form.FormCharStyles, False)
        ' Each run resets the same three fields, so the two checks differ only in the Append Topic
        ' ID tick: style 2 is chosen to use and the append style is left unselected.
        Dim Go = Function(AppendTopicID As Boolean)
                     Form.cmbUseStyle.SelectedValue = 2
                     Form.chkAppendTopicID.Checked = AppendTopicID
                     Form.cmbAppendStyle.SelectedIndex = -1
                     Return Answering(Sub() Form.btnOK.PerformClick(), Reply(DialogResult.OK), Reply(DialogResult.No))
                 End Function
        Try
            Form.Show()

            Assert.EndsWith("Append Topic ID Style must be specified.", Assert.Single(Go(True)))
            ' The refused OK leaves the window open without an OK result, so the same form serves
            ' the second run.
            Assert.NotEqual(DialogResult.OK, Form.DialogResult)
            ' With the box unticked, the missing append style is not reported, and the only
            ' message is the overwrite warning.
            Assert.EndsWith("ALL TOPIC TEXT WILL BE OVERWRITTEN.", Assert.Single(Go(False)))
        Finally
            Form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ApplyReUseTopicsRebuildsTheContainerTextFromItsList()
        ' The list embeds topic 101, whose only paragraph has style 2, and pastes topic 102, whose
        ' only paragraph has style 1.
        Dim Path = WriteLibrary(Container, "", AutoEmbedJson(103, "E101,P102"))
        Dim Context = LoggedIn(Path)
        Dim Objects = Context.GetServiceInstance(Of ObjectCommon)()
        Dim Topics = Context.GetServiceInstance(Of Topic)()
        Dim Brief = Objects.GetObjectBrief(103)
        ' Each call reads the list back from the variable and rebuilds topic 103 from scratch, so
        ' the four results do not build on one another. 11 is the character style of the appended
        ' ID.
        Dim Apply = Function(SepParas As Boolean, AppendTopicID As Boolean)
                        Dim List = GetAutoEmbedTopicsForContainerTopic(Objects, Context.GetServiceInstance(Of Variable)(), 1, Brief, True)
                        Assert.True(EmbedTopics(Objects, Topics, Brief, List, SepParas, 1, AppendTopicID, 11))
                        Return StoredText(Path, 103)
                    End Function

        ' With separate paragraphs, the reference to 101 gets its own paragraph in 101's style 2,
        ' then 102's paragraph is copied with style 1. AppendTopicID adds " [101]" in character
        ' style 11 right after the reference.
        Assert.Equal("<Text><p id=""2""><tref id=""101"" /></p><p id=""1"">Second text</p></Text>", Apply(True, False))
        Assert.Equal("<Text><p id=""2""><tref id=""101"" /><cs id=""11""> [101]</cs></p><p id=""1"">Second text</p></Text>", Apply(True, True))
        ' Inline, the reference and 102's text share one paragraph, which takes style 1 from the
        ' pasted 102 rather than style 2 from 101.
        Assert.Equal("<Text><p id=""1""><tref id=""101"" />Second text</p></Text>", Apply(False, False))
        Assert.Equal("<Text><p id=""1""><tref id=""101"" /><cs id=""11""> [101]</cs>Second text</p></Text>", Apply(False, True))
    End Sub

    <Fact>
    Public Sub ApplyReUseTopicsClearsTheContainerWhenItsListHasNoValidTopic()
        Dim Path = WriteLibrary(Container, "", AutoEmbedJson(103, "E999,x"))
        Dim Context = LoggedIn(Path)
        Dim Objects = Context.GetServiceInstance(Of ObjectCommon)()
        Dim Brief = Objects.GetObjectBrief(103)

        Dim List = GetAutoEmbedTopicsForContainerTopic(Objects, Context.GetServiceInstance(Of Variable)(), 1, Brief, True)
        ' EmbedTopics still reports success with an empty list, and the container keeps only an
        ' empty Text element.
        Assert.True(EmbedTopics(Objects, Context.GetServiceInstance(Of Topic)(), Brief, List, True, 1, False, 11))

        Assert.Empty(List)
        Assert.Equal("<Text></Text>", StoredText(Path, 103))
    End Sub

    <Fact>
    Public Sub ReplaceReUseTopicsKeepsTheActionRemovesOnEmptyAndReportsWhetherAnythingMatched()
        Dim Path = WriteLibrary(Container, "", AutoEmbedJson(103, "E101,P102,101,E104"))
        Dim Stored = Service(Of Variable)(Path).GetAssignmentByName(103, "AutoEmbedTopics").Value
        ' Pairs match whole topic IDs. The action letter is kept, an entry with no letter stays
        ' bare, and an empty replacement drops the entry and its comma, so E101,P102,101,E104
        ' becomes E105,P109,105.
        Dim Pairs = {New FindReplacePair With {.FindText = "102", .ReplaceText = "109"},
                     New FindReplacePair With {.FindText = "101", .ReplaceText = "105"},
                     New FindReplacePair With {.FindText = "104", .ReplaceText = ""}}.ToList()
        Dim NewValue As String = Nothing

        Assert.True(ReplaceReuseTopics(Stored, Pairs, NewValue))
        Assert.Equal("E105,P109,105", NewValue)

        ' With no match the method returns False but still sets NewValue, here to the input
        ' unchanged.
        Assert.False(ReplaceReuseTopics("E1,P2", Pairs, NewValue))
        Assert.Equal("E1,P2", NewValue)

        Assert.True(ReplaceReuseTopics("E104", Pairs, NewValue))
        Assert.Equal("", NewValue)

        ' Spaces after the commas, as ExtractTopics reads them.
        Assert.True(ReplaceReuseTopics("E101, P102, 104", Pairs, NewValue))
        ' The spaces are not written back, and the removed 104 leaves no trailing comma.
        Assert.Equal("E105,P109", NewValue)
    End Sub

    <Fact>
    Public Sub ExtractTopicsReadsActionCodesAndListsInvalidAndVariantEntries()
        ' Topic 105 is a variant of topic 101, and object 106 is a hyperlink, not a topic.
        Dim Path = WriteLibrary(TopicJson(105, "Variant", "<Text><p id=""1"">V</p></Text>", 101) & "," &
                                "{'ObjectId':106,'ObjectType':'Hyperlink','Description':'Link'}")
        Dim Invalid As New List(Of String)
        ' An entry is an upper-case E or P followed by a topic ID, and a bare ID is read as Embed.
        Dim Codes = "E101, P102,102,x,,105,106,999,p101"

        ' Codes is passed by reference and rewritten to the valid IDs alone, without letters or
        ' spaces.
        Dim Found = ExtractTopics(Service(Of ObjectCommon)(Path), Codes, True, Invalid)

        Assert.Equal({"101 First Embed", "102 Second Paste", "102 Second Embed"}, Found.Select(Function(t) t.ID & " " & t.Description & " " & t.Action))
        ' Rejected entries come back as written and in order: x, the empty entry between two
        ' commas, the variant 105, the hyperlink 106, the missing 999 and the lower-case p101.
        Assert.Equal({"x", "", "105", "106", "999", "p101"}, Invalid)
        Assert.Equal("101,102,102", Codes)
    End Sub

    <Fact>
    Public Sub GetAutoEmedVariableNeedsExactlyOnePlainAutoEmbedTopicsVariable()
        Dim Check = Function(Path As String)
                        Dim Found As AuthorIT.API.Dto.Variable = Nothing
                        Dim Result As Boolean
                        ' The close button is disabled first, so each case shows whether the
                        ' method turned it back on.
                        General.ProgressForm.btnClose.Enabled = False
                        Dim Seen = Answering(Sub() Result = GetAutoEmedVariable(Service(Of Variable)(Path), Found), Reply(DialogResult.OK))
                        Return Result & " " & Seen.Count & " " & General.ProgressForm.btnClose.Enabled & " " & If(Found Is Nothing, "-", CStr(Found.VariableId))
                    End Function

        Assert.Equal("False 1 True -", Check(WriteLibrary(AutoEmbedVariable:="")))
        ' A lower-case autoembedtopics is not taken as the variable.
        Assert.Equal("False 1 True -", Check(WriteLibrary("", "{'VariableId':2,'Name':'autoembedtopics','VariableType':'Text'}")))
        ' A variable with the right name that is variant criteria and has no Text type is still
        ' returned in Found. The method reports False with one message.
        Assert.Equal("False 1 True 1", Check(WriteLibrary(AutoEmbedVariable:="{'VariableId':1,'Name':'AutoEmbedTopics','IsVariantCriteria':true}")))
        ' Only here does the method succeed: AutoEmbedTopicsOld is not taken as a second match, no
        ' message appears and the close button stays disabled.
        Assert.Equal("True 0 False 1", Check(WriteLibrary("", "{'VariableId':2,'Name':'AutoEmbedTopicsOld','VariableType':'Text'}")))
    End Sub

    <Fact>
    Public Sub GetEmbedTopicsXMLTakesParagraphStylesFromTheReUsedTopics()
        ' Topic 104 has paragraphs of styles 1 and 2, topic 105 has none, and topic 106 has one
        ' empty paragraph of style 2. Topics 101 and 102 come with every library.
        Dim Path = WriteLibrary(TopicJson(104, "Two paras", "<Text><p id=""1"">A</p><p id=""2"">B</p></Text>") & "," &
                                TopicJson(105, "Empty", "<Text />") & "," & TopicJson(106, "Empty para", "<Text><p id=""2"" /></Text>"))
        Dim Topics = Service(Of Topic)(Path)
        ' Each build parses its codes afresh and starts from an empty Text element, with 7 as the
        ' fallback style. Inline, pasted paragraphs stay separate and the next pasted text joins
        ' the last one, so B is followed by Second text.
        Dim Build = Function(Codes As String, SepParas As Boolean)
                        Dim List = ExtractTopics(Service(Of ObjectCommon)(Path), Codes, True, New List(Of String))
                        Dim Text = "<Text />"
                        Assert.True(GetEmbedTopicsXML(Topics, 103, List, Text, SepParas, 7, False, 11))
                        Return Text
                    End Function

        ' An embedded topic's paragraph takes the style of the topic's last paragraph, or UseStyle
        ' when the topic has none.
        Assert.Equal("<Text><p id=""2""><tref id=""104"" /></p><p id=""7""><tref id=""105"" /></p></Text>", Build("E104,E105", True))
        ' Inline, the paragraph takes the first pasted topic's first style...
        Assert.Equal("<Text><p id=""1""><tref id=""101"" />A</p><p id=""2"">BSecond text</p></Text>", Build("E101,P104,P102", False))
        ' ...or, with nothing pasted, the last embedded topic's style.
        Assert.Equal("<Text><p id=""2""><tref id=""102"" /><tref id=""101"" /></p></Text>", Build("E102,E101", False))
        ' A pasted topic whose only paragraph is empty adds no text.
        Assert.Equal("<Text><p id=""2""><tref id=""101"" /></p></Text>", Build("E101,P106", False))
    End Sub

End Class
