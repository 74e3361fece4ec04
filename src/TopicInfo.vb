' Returns the style id of the first or last element of any name directly under a topic's Text
' root, parsing the topic XML with the shared string loader.
Imports System.Xml
Imports AuthorIT.Extensibility.Application

Module TopicInfo

    ''' <summary>
    ''' Any FirstOrLast other than exactly "First" picks the last child, and -1 means Text has no
    ''' element children. The id string is converted implicitly to Integer, so a non-numeric id or a
    ''' child without id throws, is shown in a message box, and the function returns 0, the Integer
    ''' default.
    ''' </summary>
    Function GetParaStyleInTopic(ByVal strInputTopicText As String, ByVal FirstOrLast As String) As Integer
        Try
            WriteLogDebug(3, "TopicInfo.GetFinalParaStyleInTopic()")
            Dim objDoc As XmlDocument
            Dim nsmgr As XmlNamespaceManager
            Dim TextNodes As XmlNodeList

            objDoc = New XmlDocument
            nsmgr = New XmlNamespaceManager(objDoc.NameTable)
            LoadXMLstring(strInputTopicText, objDoc, nsmgr)

            Dim strFindString As String
            strFindString = "Text/*"
            WriteLogDebug(2, "Find String: " & strFindString)
            TextNodes = objDoc.SelectNodes(strFindString, nsmgr)

            Dim iStop As Integer
            WriteLogDebug(3, "TextNodes.count: " & TextNodes.Count)
            If TextNodes.Count <= 0 Then
                GetParaStyleInTopic = -1
            Else
                If FirstOrLast = "First" Then
                    iStop = 0
                Else
                    iStop = TextNodes.Count - 1
                End If
                WriteLogDebug(4, "XML: " & TextNodes.Item(TextNodes.Count - 1).OuterXml)
                GetParaStyleInTopic = TextNodes.Item(iStop).Attributes("id").Value
            End If

            WriteLogDebug(3, "Style ID: " & GetParaStyleInTopic)
            TextNodes = Nothing
        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, APP_NAME)
        End Try
    End Function

End Module
