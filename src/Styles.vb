' Finds paragraph (p) or character (cs) elements under a topic's Text root whose id equals a given
' style, optionally filtered by their text, and either reports that one exists or rewrites them,
' returning the new topic XML through a ByRef string. Character styles with an empty replacement
' are unwrapped by string substitution on the parent's inner XML; every other replacement
' overwrites the id attribute. Because unwrapping rebuilds nodes, the query is rerun until the
' match count stops changing. GetStyles separately fills two id-to-name dictionaries from the
' style service.
Imports AuthorIT.API.Dto
Imports AuthorIT.API.Services
Imports System.Xml
Imports AuthorIT.Extensibility.Application


Module Styles

    ''' <summary>
    ''' Results come back through ByRef arguments: StyleFound, ReplaceCount, and strOutputTopicText,
    ''' which is assigned only when the loop finishes, so a check-only call or an exception leaves
    ''' the caller's value as it was.
    ''' </summary>
    Public Sub FindAndReplaceStyles(ByVal PerformReplace As Boolean, ByVal strInputTopicText As String, ByRef strOutputTopicText As String, _
                                    ByVal StyleType As String, ByVal FindStyle As String, ByVal RemoveStyle As Boolean, ByVal ReplaceStyle As String, _
                                    ByVal FindText As String, ByVal ExactMatch As Boolean, ByVal MatchCase As Boolean, ByRef StyleFound As Boolean, ByRef ReplaceCount As Integer)

        Dim objDoc As XmlDocument
        Dim nsmgr As XmlNamespaceManager
        Dim TextNode As XmlNode
        Dim TextNodes As XmlNodeList
        Dim strFindString As String
        Dim PrevNode As XmlNode
        Dim NodeCount As Integer
        Dim i As Integer
        Dim strCharStyleText As String
        Dim NodeCountLast As Long
        Dim FoundText As Boolean

        Try

            StyleFound = False
            ' RemoveStyle overrides any ReplaceStyle given, so the loop below takes the same path
            ' as an empty ReplaceStyle.
            If RemoveStyle = True Then
                ReplaceStyle = ""
            End If

            WriteLogDebug(3, "Inside Styles.ReplaceStyles()")
            WriteLogDebug(3, "Style Type: " & StyleType)
            WriteLogDebug(3, "Input XML: " & strInputTopicText)
            WriteLogDebug(3, "Finding Style:" & FindStyle)
            WriteLogDebug(3, "Replacing with Style: " & ReplaceStyle)
            WriteLogDebug(3, "Match Text: " & FindText)
            WriteLogDebug(3, "Exact Match: " & ExactMatch)
            WriteLogDebug(3, "Match Case: " & MatchCase)

            objDoc = New XmlDocument
            nsmgr = New XmlNamespaceManager(objDoc.NameTable)
            ' The string loader registers no prefix, so the unprefixed XPath below matches only
            ' elements in no namespace, and since it is evaluated from the document node, Text
            ' must be the root element.
            LoadXMLstring(strInputTopicText, objDoc, nsmgr)


            If StyleType = "PARA" Then
                ' Any StyleType other than "PARA" searches cs elements. FindStyle is spliced in
                ' verbatim: "12" gives Text//p[@id = "12"], matching p at any depth below Text.
                strFindString = "Text//p[@id = """ & FindStyle & """]"
            Else
                strFindString = "Text//cs[@id = """ & FindStyle & """]"
            End If

            WriteLogDebug(2, "Find String: " & strFindString)
            TextNodes = objDoc.SelectNodes(strFindString, nsmgr)
            NodeCount = TextNodes.Count
            WriteLogDebug(3, "Processing " & NodeCount & " items with style...")

            i = 1
            ReplaceCount = 0
            NodeCountLast = -1

            ' Each pass rescans, and the loop ends once a pass leaves the count unchanged.
            ' Renaming three matches to another style: 3 vs -1 runs, the requery finds 0, 0 vs 3
            ' runs an empty pass, then 0 equals 0 and it stops. A filter that skips every match
            ' stops after the second pass.
            While NodeCount <> NodeCountLast


                NodeCountLast = NodeCount
                i = 1

                For Each TextNode In TextNodes
                    WriteLogDebug(12, "    TextNode.InnerText.ToString: " & TextNode.InnerText)
                    ' InnerText joins all descendant text. With FindText "note" and text "Note:
                    ' see below", ExactMatch fails; the substring test passes when MatchCase is
                    ' False (Text compare) and fails when it is True (Binary compare). An empty
                    ' FindText accepts every node.
                    If FindText <> "" Then
                        If ExactMatch = True Then
                            If MatchCase = True Then
                                If StrComp(TextNode.InnerText, FindText, CompareMethod.Binary) = 0 Then
                                    FoundText = True
                                Else
                                    FoundText = False
                                End If
                            Else
                                If StrComp(TextNode.InnerText, FindText, CompareMethod.Text) = 0 Then
                                    FoundText = True
                                Else
                                    FoundText = False
                                End If
                            End If
                        Else
                            If MatchCase = True Then
                                If InStr(TextNode.InnerText, FindText, CompareMethod.Binary) > 0 Then
                                    FoundText = True
                                Else
                                    FoundText = False
                                End If
                            Else
                                If InStr(TextNode.InnerText, FindText, CompareMethod.Text) > 0 Then
                                    FoundText = True
                                Else
                                    FoundText = False
                                End If
                            End If
                        End If
                    Else
                        FoundText = True
                    End If


                    ' In check-only mode the first accepted node ends the call at once, with
                    ' ReplaceCount still 0 and the output string unset.
                    If FoundText = True And PerformReplace = False Then
                        WriteLogDebug(2, "Style found, but not replacing. Exiting sub.")
                        StyleFound = True
                        Return
                    ElseIf FoundText = True Then

                        StyleFound = True
                        If StyleType = "CHAR" And ReplaceStyle = "" Then
                            'remove char style, keeping its text.
                            PrevNode = TextNode.ParentNode


                            If Not PrevNode Is Nothing Then
                                ' Unwrapping replaces the cs element's own markup (its OuterXml)
                                ' inside the parent's InnerXml with its inner XML, so an empty cs
                                ' or one with more attributes is hit too. Every identical
                                ' occurrence in that parent is unwrapped at once.
                                strCharStyleText = TextNode.InnerXml
                                WriteLogDebug(2, "Char Style Text: " & strCharStyleText)
                                WriteLogDebug(2, "PrevNode - PrevNode.InnerXML: " & PrevNode.InnerXml)

                                Dim strFindReplace As String
                                strFindReplace = TextNode.OuterXml
                                WriteLogDebug(2, "Replace Match: '" & strFindReplace & "'")

                                Dim strReplaceText As String
                                ' Replace substitutes every occurrence, case-sensitively by
                                ' default: parent inner XML a<cs id="5">b</cs>c becomes abc.
                                strReplaceText = Replace(PrevNode.InnerXml, strFindReplace, strCharStyleText)
                                WriteLogDebug(2, "Replace Text:                 " & strReplaceText)
                                ' Assigning InnerXml discards the parent's old children and parses
                                ' new ones, so nodes already gathered from that parent no longer
                                ' sit in the document; the requery after the pass finds the
                                ' rebuilt copies.
                                PrevNode.InnerXml = strReplaceText


                                ReplaceCount = ReplaceCount + 1

                            Else
                                WriteLogDebug(2, "ERROR: PrevNode is NOTHING")
                            End If
                        Else
                            ' The id attribute is overwritten, wherever it stands. For PARA with an
                            ' empty ReplaceStyle, the id becomes "" and the element stays in place.
                            TextNode.Attributes("id").Value = ReplaceStyle
                            ReplaceCount = ReplaceCount + 1
                        End If

                    End If
                    i = i + 1
                Next

                TextNodes = objDoc.SelectNodes(strFindString, nsmgr)
                NodeCount = TextNodes.Count

            End While

            WriteLogDebug(2, ReplaceCount & " styles replaced.")
            strOutputTopicText = objDoc.OuterXml
            WriteLogDebug(3, "Output XML: " & strOutputTopicText)
            TextNodes = Nothing
        Catch ex As Exception
            ' Any exception, such as input that is not well-formed XML, ends here in a message box
            ' and does not reach the caller.
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
        End Try

    End Sub

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so neither dictionary may already hold a returned
    ''' id; nothing here catches that, so it reaches the caller. Paragraph styles are loaded before
    ''' character styles.
    ''' </summary>
    Public Sub GetStyles(ByRef styleService As Style, ByVal ParaStyles As Dictionary(Of Integer, String), ByRef CharStyles As Dictionary(Of Integer, String), ByRef TestMode As Boolean)

        Dim oStyleInfoItemCollection As IList(Of StyleInfoItem) = styleService.GetStyleList(AuthorIT.API.Models.Enums.StyleType.Paragraph)

        For Each objstyle As AuthorIT.API.Dto.StyleInfoItem In oStyleInfoItemCollection
            WriteLogDebug(2, "    Paragraph Style: " & objstyle.Description & " (" & objstyle.Id & ")")
            ParaStyles.Add(objstyle.Id, objstyle.Description)
        Next

        oStyleInfoItemCollection = styleService.GetStyleList(AuthorIT.API.Models.Enums.StyleType.Character)
        For Each objstyle As AuthorIT.API.Dto.StyleInfoItem In oStyleInfoItemCollection
            WriteLogDebug(2, "    Character Style: " & objstyle.Description & " (" & objstyle.Id & ")")
            CharStyles.Add(objstyle.Id, objstyle.Description)
        Next

        WriteLogDebug(1, "Finished loading styles.")

    End Sub

End Module
