Imports Newtonsoft.Json
Imports AuthorIT.API.Services
Imports AuthorIT.Extensibility.Extension

Public Module ReUse

    Public Const ACTION_EMBED As String = "Embed"
    Public Const ACTION_CODE_EMBED As String = "E"
    Public Const ACTION_PASTE As String = "Paste"
    Public Const ACTION_CODE_PASTE As String = "P"
    Public Const AUTO_EMBED_TOPICS_VAR_NAME As String = "AutoEmbedTopics"
    ''' <summary>
    ''' This is a one-element char array holding the comma, used as both the split and the join
    ''' delimiter.
    ''' </summary>
    Public AUTO_EMBED_TOPICS_VAR_VALUE_DELIMITER() As Char = {","c}

    '*********************************************************
    ' Topic Embed Processing
    '*********************************************************
    ''' <summary>
    ''' Take EmbedTopicStrings provided in an Embed Topic String array and returns objects where valid and adds
    ''' invalid to the invalid topics list. If Silent=False, an invalid topic message will appear for each time an
    ''' invalid topic is encountered.
    ''' 
    ''' Syntax: Topic ID,S,Topic ID...
    '''    Where S represents a style ID or - or 0 and represents the default style.
    ''' 
    ''' </summary>
    ''' <param name="objectService"></param>
    ''' <param name="EmbedTopicStrings"></param>
    ''' <param name="Silent"></param>
    ''' <param name="InvalidTopics"></param>
    ''' <returns></returns>
    Public Function ExtractTopics(ByRef objectService As ObjectCommon, ByRef EmbedTopicStrings As String, Silent As Boolean, InvalidTopics As List(Of String)) As List(Of Topics)
        Logs.WriteLogDebug(4, "In ExtractTopics")

        Dim TheseTopics As New List(Of Topics)
        Dim ThisTopic As String       'Push the string into an array.
        Dim ErrMsg As String

        Try
            ' Each entry is an optional action code followed by a topic ID. For example, "E101,
            ' P102,103" gives Embed 101, Paste 102 and Embed 103. Empty entries are not removed,
            ' so they fail validation as non-numeric.
            Dim arrTopics() As String = Split(EmbedTopicStrings, ",")
            ' EmbedTopicStrings is ByRef and is rebuilt below with valid IDs only, without action
            ' codes. If an exception occurs it holds only the entries processed so far, and the
            ' exception is passed on rather than a partial list returned.
            EmbedTopicStrings = ""

            For Each ThisTopic In arrTopics
                Dim objTopic As Topics
                Dim objTopicBrief As AuthorIT.API.Dto.ObjectBrief
                Dim sAction As String

                ThisTopic = Trim(ThisTopic)
                ' Only uppercase "E" and "P" are recognised. Any other first character means
                ' Embed, and the whole entry is kept as the ID.
                sAction = Mid(ThisTopic, 1, 1)

                If sAction = ACTION_CODE_EMBED Then 'This is an EMBED
                    ThisTopic = Mid(ThisTopic, 2)
                    sAction = ACTION_EMBED
                ElseIf sAction = ACTION_CODE_PASTE Then 'This is an PASTE
                    ThisTopic = Mid(ThisTopic, 2)
                    sAction = ACTION_PASTE
                Else
                    sAction = ACTION_EMBED
                End If

                Logs.WriteLogDebug(3, "Processing topic: " & ThisTopic)
                ErrMsg = ""

                ' IsValidTopicToEmbed takes ThisTopic ByRef and trims it again.
                If IsValidTopicToEmbed(objectService, ThisTopic, ErrMsg) Then
                    objTopicBrief = objectService.GetObjectBrief(CInt(ThisTopic))

                    objTopic = New Topics
                    objTopic.ID = objTopicBrief.ObjectId
                    objTopic.Description = objTopicBrief.Description
                    objTopic.Action = sAction
                    TheseTopics.Add(objTopic)

                    ' Example: "E5,x,P6" is cleaned to "5,6".
                    If EmbedTopicStrings = "" Then
                        EmbedTopicStrings = ThisTopic
                    Else
                        EmbedTopicStrings = EmbedTopicStrings & "," & ThisTopic
                    End If
                Else
                    Logs.WriteLogDebug(3, "Silent?: " & Silent)
                    ' Invalid entries go to the caller's list. Silent suppresses only the message
                    ' box, not the logging.
                    InvalidTopics.Add(ThisTopic)
                    If Not Silent Then
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                    End If
                End If
            Next

            Logs.WriteLogDebug(3, "Cleansed EmbedTopicStrings: " & EmbedTopicStrings)

            Logs.WriteLogDebug(3, "Current Topics: " & TheseTopics.Count)

        Catch ex As Exception
            Logs.WriteLogDebug(1, "Error: " & ex.Message)
            Throw
        End Try

        Return TheseTopics
    End Function

    ''' <summary>
    ''' The checks run in order: numeric, exists as a topic, not a variant. The first failure sets
    ''' ErrorMessage and returns False. An exception also returns False but leaves ErrorMessage
    ''' unchanged.
    ''' </summary>
    Public Function IsValidTopicToEmbed(ByRef objectService As ObjectCommon, ByRef ThisTopic As String, ByRef ErrorMessage As String) As Boolean
        Logs.WriteLogDebug(4, "In IsValidTopicToEmbed")
        Dim ObjectBrief As AuthorIT.API.Dto.ObjectBrief

        Try
            IsValidTopicToEmbed = True
            ThisTopic = Trim(ThisTopic)
            Logs.WriteLogDebug(3, "Processing topic: " & ThisTopic)

            If Not IsNumeric(ThisTopic) Then
                Logs.WriteLogDebug(1, "    ERROR: Invalid Object ID: " & ThisTopic)
                ErrorMessage = " ERROR: Invalid Object ID: " & ThisTopic
                Return False
            End If

            If Not objectService.CheckExistsWithObjectType(CInt(ThisTopic), AuthorIT.API.Dto.ObjectType.Topic) Then
                Logs.WriteLogDebug(1, "    ERROR: Object is either not a valid object or is not a topic: " & ThisTopic)
                ErrorMessage = "ERROR: Object is either not a valid object or is not a topic: " & ThisTopic
                Return False
            End If

            Logs.WriteLogDebug(3, "  Is topic object")
            ObjectBrief = objectService.GetObjectBrief(CInt(ThisTopic))

            ' A VariantParentId above zero marks a variant; only primary topics pass.
            If ObjectBrief.VariantParentId > 0 Then
                Logs.WriteLogDebug(1, "    ERROR: Topic is a variant topic. Only primary object can be added: " & ThisTopic)
                ErrorMessage = "ERROR: Topic is a variant topic. Only primary object can be added: " & ThisTopic
                Return False
            End If

            Logs.WriteLogDebug(2, "    Valid Topic: " & ObjectBrief.Description & " (" & ObjectBrief.ObjectId & ")")
            Return True
        Catch ex As Exception
            Logs.WriteLogDebug(1, "Error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the container topic's text entirely from EmbedTopicList, so existing text is
    ''' replaced, not merged. Returns True even when GetEmbedTopicsXML fails; only an exception
    ''' gives False.
    ''' </summary>
    Public Function EmbedTopics(ByRef objectService As ObjectCommon, ByRef topicService As Topic, ByRef TopicObject As AuthorIT.API.Dto.ObjectBrief, ByRef EmbedTopicList As List(Of Topics), SepParas As Boolean, UseStyle As Integer, AppendTopicID As Boolean, ByRef AppendTopicStyle As Integer) As Boolean
        Logs.WriteLogDebug(4, "In EmbedTopics")
        Logs.WriteLogDebug(4, "    Sep Paras?: " & SepParas)
        Logs.WriteLogDebug(4, "    Use Style?: " & UseStyle)
        Logs.WriteLogDebug(4, "    Append Topic ID?: " & AppendTopicID)
        Logs.WriteLogDebug(4, "    Append Topic Style?: " & AppendTopicStyle)
        Dim sTopicText As String

        Try
            If EmbedTopicList.Count < 1 Then
                'No topics to embed so save blank text
                Logs.WriteLogDebug(1, "    ERROR: No valid topics to embed. Saving blank topic.")
                ' An empty list clears the container topic.
                topicService.SaveTopicTextFromXml(TopicObject.ObjectId, "<Text></Text>")
            Else
                Logs.WriteLogDebug(3, "Getting Topic XML")
                ' This text is only logged by GetEmbedTopicsXML before being overwritten.
                sTopicText = topicService.GetTopicTextXml(TopicObject.ObjectId)

                If GetEmbedTopicsXML(topicService, TopicObject.ObjectId, EmbedTopicList, sTopicText, SepParas, UseStyle, AppendTopicID, AppendTopicStyle) Then
                    topicService.SaveTopicTextFromXml(TopicObject.ObjectId, sTopicText)
                    Logs.WriteLogDebug(1, "    Topic Updated.")
                Else
                    Logs.WriteLogDebug(1, "    ERROR: Could not resolve topic XML. Topic not updated")
                End If
            End If

            Return True
        Catch ex As Exception
            Logs.WriteLogDebug(1, "Could not update topic: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' IncludeFinalParaMark chooses between one paragraph per entry and all entries inline in a
    ''' single paragraph. Always returns True.
    ''' </summary>
    Public Function GetEmbedTopicsXML(ByRef topicService As Topic, TopicID As Integer, ByRef EmbedTopicList As List(Of Topics), ByRef TopicText As String, IncludeFinalParaMark As Boolean, UseStyle As Integer, AppendTopicID As Boolean, ByRef AppendTopicStyle As Integer) As Boolean
        Logs.WriteLogDebug(4, "In GetEmbedTopicsXML")
        Dim bHasEmbeddedTopics As Boolean
        Dim ThisTopic As Topics
        Dim UseEmbedTopicStyle As Integer
        Dim FirstEmbedStyle As Integer

        bHasEmbeddedTopics = False

        GetEmbedTopicsXML = True
        Logs.WriteLogDebug(3, "Topic XML BEFORE: " & TopicText)

        TopicText = ""
        UseEmbedTopicStyle = UseStyle

        'Set the XML for all the embed topics
        For Each ThisTopic In EmbedTopicList

            ' Embed entries become tref references. Any other action copies the source topic's XML
            ' in place.
            If ThisTopic.Action = ACTION_EMBED Then
                'This is a checkbox in the list box and EMBED option selected

                'Get the last Topic Style in the next topic
                UseEmbedTopicStyle = TopicInfo.GetParaStyleInTopic(topicService.GetTopicTextXml(ThisTopic.ID), "Last")

                ' The style comes from the last paragraph of the referenced topic. Zero or a
                ' negative value falls back to UseStyle.
                If UseEmbedTopicStyle <= 0 Then
                    UseEmbedTopicStyle = UseStyle
                End If

                If IncludeFinalParaMark Then
                    ' Example: ID 101, style 7, AppendTopicID with style 3 gives <p id="7"><tref
                    ' id="101" /><cs id="3"> [101]</cs></p>.
                    TopicText = TopicText & "<p id=""" & UseEmbedTopicStyle & """><tref id=""" & ThisTopic.ID & """ />"
                    If AppendTopicID Then
                        TopicText = TopicText & "<cs id=""" & AppendTopicStyle & """> [" & ThisTopic.ID & "]</cs>"
                    End If
                    TopicText = TopicText & "</p>"
                Else
                    TopicText = TopicText & "<tref id=""" & ThisTopic.ID & """ />"
                    If AppendTopicID Then
                        TopicText = TopicText & "<cs id=""" & AppendTopicStyle & """> [" & ThisTopic.ID & "]</cs>"
                    End If
                End If
            Else
                'Append topic as is

                If IncludeFinalParaMark Then
                    TopicText = TopicText & GetTopicTextXmlWithoutTextTags(topicService, ThisTopic.ID)
                Else
                    TopicText = TopicText & GetTopicTextXmlWithoutTextAndPTags(topicService, ThisTopic.ID)
                End If

                ' bHasEmbeddedTopics is set only by pasted entries, so FirstEmbedStyle comes from
                ' the first pasted topic's first paragraph.
                If Not bHasEmbeddedTopics Then
                    'Get the first Topic Style in the next topic if we haven't got a topic that is being embedded
                    FirstEmbedStyle = TopicInfo.GetParaStyleInTopic(topicService.GetTopicTextXml(ThisTopic.ID), "First")

                    If FirstEmbedStyle <= 0 Then
                        FirstEmbedStyle = UseStyle
                    End If
                End If

                bHasEmbeddedTopics = True
            End If
        Next

        ' In inline mode the single wrapping paragraph uses the first pasted topic's style if any
        ' entry was pasted. Otherwise it uses the style from the last Embed entry, or UseStyle.
        If Not IncludeFinalParaMark Then

            If bHasEmbeddedTopics Then
                TopicText = "<Text><p id=""" & FirstEmbedStyle & """>" & TopicText & "</p></Text>"
            Else
                TopicText = "<Text><p id=""" & UseEmbedTopicStyle & """>" & TopicText & "</p></Text>"
            End If
        Else
            TopicText = "<Text>" & TopicText & "</Text>"
        End If

        Logs.WriteLogDebug(3, "Topic XML AFTER:  " & TopicText)
    End Function

    ''' <summary>
    ''' Removes the Text wrapper in both its self-closing and open/close forms, leaving the
    ''' paragraph XML. An empty topic yields "".
    ''' </summary>
    Public Function GetTopicTextXmlWithoutTextTags(ByRef topicService As Topic, TopicID As Integer) As String
        Dim sXml As String

        sXml = topicService.GetTopicTextXml(TopicID)
        sXml = Replace(sXml, "<Text />", "")
        sXml = Replace(sXml, "<Text>", "")
        sXml = Replace(sXml, "</Text>", "")

        Return sXml
    End Function

    Public Function GetTopicTextXmlWithoutTextAndPTags(ByRef topicService As Topic, TopicID As Integer) As String
        Dim sXml As String

        sXml = topicService.GetTopicTextXml(TopicID)
        sXml = Replace(sXml, "<Text />", "")
        sXml = Replace(sXml, "<Text>", "")
        sXml = Replace(sXml, "</Text>", "")

        'Strip out the P tags
        If sXml <> "" Then
            ' Assumes the text starts with one opening p tag and ends with "</p>". It drops
            ' everything through the first ">" and the last four characters. Example: "<p
            ' id="5">Hello</p>" gives "Hello". Inner paragraph tags of a multi-paragraph topic
            ' remain. A lone self-closed empty paragraph, such as "<p id="5" />", gives "".
            sXml = Mid(sXml, InStr(sXml, ">", CompareMethod.Text) + 1)
            sXml = Mid(sXml, 1, Math.Max(Len(sXml) - 4, 0))
        End If

        Logs.WriteLogDebug(5, "Without P tags: " & sXml)

        Return sXml
    End Function

    ''' <summary>
    ''' Returns an empty list when the topic has no assignment of the variable. Invalid IDs are
    ''' collected into a local list that is then discarded. Value is passed ByRef, so the cleaned ID
    ''' list is written back into the local assignment object only.
    ''' </summary>
    Public Function GetAutoEmbedTopicsForContainerTopic(ByRef objectService As ObjectCommon, ByRef varService As Variable, ByRef VariableID As Integer, ByRef TopicObject As AuthorIT.API.Dto.ObjectBrief, ByRef Silent As Boolean) As List(Of Topics)
        Logs.WriteLogDebug(4, "In GetAutoEmbedTopicsForContainerTopic")

        Dim InvalidTopics As New List(Of String)
        Dim RetVal As New List(Of Topics)
        Dim VariableAssignment As New AuthorIT.API.Dto.VariableAssignment

        VariableAssignment.VariableId = VariableID
        VariableAssignment.ObjectId = TopicObject.ObjectId

        If varService.CheckAssignmentExists(VariableAssignment) Then
            Logs.WriteLogDebug(1, "Processing topic: " & TopicObject.Description & " (" & TopicObject.ObjectId & ")")
            VariableAssignment = varService.GetAssignment(TopicObject.ObjectId, VariableID)
            Logs.WriteLogDebug(1, "    Embed Topics: " & VariableAssignment.Value)
            RetVal = ExtractTopics(objectService, VariableAssignment.Value, Silent, InvalidTopics)
        End If

        Return RetVal
    End Function

    '''<summary>
    '''Get the <AutoEmbedTopics> variable details and check it is not variant and if it has issues, warn the user.
    '''</summary>
    '''<param name="varService">Address of the variable service</param>
    '''<param name="EmbedTopicsVariable">Variable details will be put here</param>
    '''<returns>Return true if the variable is okay to use, or false if criteria is not set up correctly.</returns>
    Public Function GetAutoEmedVariable(ByRef varService As Variable, ByRef EmbedTopicsVariable As AuthorIT.API.Dto.Variable) As Boolean
        ' Requires exactly one variable with this name, so none or duplicates fail, and it must
        ' not be variant. On failure the progress form's Close button is re-enabled.
        Dim ReturnCode As Boolean = True

        If varService.SearchByName(AUTO_EMBED_TOPICS_VAR_NAME, False).Count <> 1 Then
            Logs.WriteLogDebug(1, "ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library. Create a text variable called <AutoEmbedTopics>.")
            MsgBox("ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library. Create a text variable called <AutoEmbedTopics>.", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            General.ProgressForm.btnClose.Enabled = True
            ReturnCode = False
        Else
            EmbedTopicsVariable = varService.GetByName(AUTO_EMBED_TOPICS_VAR_NAME)

            If EmbedTopicsVariable.IsVariantCriteria Then
                Logs.WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.")
                MsgBox("ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                General.ProgressForm.btnClose.Enabled = True
                ReturnCode = False
            Else
                Logs.WriteLogDebug(2, "AutoEmbedTopics Variable ID: " & EmbedTopicsVariable.VariableId)
            End If
        End If

        Return ReturnCode
    End Function


    ''' <summary>
    ''' Replaces the re-use topics in an AutoEmbed variable string with given find and replace topics.
    ''' For example, it will take a String<AutoEmbedTopics> value "E1,P2,3,E4" and, for the given
    ''' Find&Replace list, will substitute a topic ID with another. If the Replace String is "" it will
    ''' remove the topic ID.
    ''' Returns the newly updated variable string
    ''' </summary>
    ''' <param name="OriginalString"></param>
    ''' <param name="FindReplaceItems"></param>
    ''' <param name="NewString"></param>
    ''' <returns></returns>
    Public Function ReplaceReuseTopics(OriginalString As String, FindReplaceItems As List(Of FindReplacePair), ByRef NewString As String) As Boolean
        Dim StringArray As List(Of String)
        Dim ThisString As String
        Dim ThisStringNoCode As String
        Dim Code As String
        Dim TopicFound As Boolean

        'Convert the comma deliminated string to an array.
        StringArray = OriginalString.Split(AUTO_EMBED_TOPICS_VAR_VALUE_DELIMITER, StringSplitOptions.RemoveEmptyEntries).ToList()
        TopicFound = False

        'Go through array looking for topics being replaced
        For NextIndex = StringArray.Count - 1 To 0 Step -1
            ' Spaces around an entry, as after the commas in "E1, P2", are dropped.
            ThisString = Trim(StringArray(NextIndex))
            ' Code keeps the leading action letter, or "" when the entry starts with a digit, so a
            ' replacement keeps its action. Example: "P2" with the pair 2,9 becomes "P9".
            Code = Left(ThisString, 1)
            If IsNumeric(Code) Then
                Code = ""
            End If

            'Get rid of action codes
            ThisStringNoCode = ThisString.TrimStart(ACTION_CODE_EMBED)
            ThisStringNoCode = ThisStringNoCode.TrimStart(ACTION_CODE_PASTE)

            'Check if this one is to be replaced
            For Each FindReplaceItem In FindReplaceItems
                If FindReplaceItem.FindText = ThisStringNoCode Then
                    If FindReplaceItem.ReplaceText = "" Then
                        'Delete from array
                        Logs.WriteLogDebug(1, "    Removing: " & ThisStringNoCode)
                        StringArray.RemoveAt(NextIndex)
                    Else
                        'Replace
                        Logs.WriteLogDebug(1, "    Updating: " & ThisStringNoCode & " -> " & FindReplaceItem.ReplaceText)
                        StringArray.Item(NextIndex) = Code & FindReplaceItem.ReplaceText
                    End If

                    ' The return value reports whether any entry matched; NewString is always set.
                    TopicFound = True
                    Exit For
                End If
            Next
        Next

        If StringArray.Count > 0 Then
            ' Example: "E1,P2,3,E4" with the pairs 2,9 and 4,"" gives "E1,P9,3" and returns True.
            NewString = Join(StringArray.ToArray, New String(AUTO_EMBED_TOPICS_VAR_VALUE_DELIMITER))
        Else
            NewString = ""
        End If

        Return TopicFound
    End Function


    Public Function Test()
        Dim RetVal As Object

        RetVal = "hi"

        Return RetVal
    End Function

End Module
