Imports System.Xml

Module TopicsXML

    ''' <summary>
    ''' Makes NewText the whole text of the topic: the first paragraph keeps its style id and takes
    ''' the text, and every other paragraph goes. TopicXML comes back changed, and TopicUpdated says
    ''' whether it differs from the text that came in.
    ''' </summary>
    Public Sub UpdateTopicText(ByRef TopicXML As String, ByVal NewText As String, ByRef TopicUpdated As Boolean)
        Dim xDoc As New XmlDocument()
        Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
        ProcessFiles.LoadXMLstring(TopicXML, xDoc, npMgr)
        Dim OldXML As String = xDoc.OuterXml

        Dim TextNode As XmlNode = xDoc.DocumentElement
        Dim FirstPara As XmlNode = TextNode.SelectSingleNode("p")
        If FirstPara Is Nothing Then
            FirstPara = xDoc.CreateElement("p")
        End If
        ' InnerText escapes the new text, so characters such as "&" stay text.
        FirstPara.InnerText = NewText
        While TextNode.HasChildNodes
            TextNode.RemoveChild(TextNode.FirstChild)
        End While
        TextNode.AppendChild(FirstPara)

        TopicXML = xDoc.OuterXml
        TopicUpdated = (TopicXML <> OldXML)
        WriteLogDebug(3, "Topic updated?: " & TopicUpdated)
    End Sub

End Module
