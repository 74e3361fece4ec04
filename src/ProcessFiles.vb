''' <summary>
''' Loads XML from a file or string into a caller-created XmlDocument with whitespace preserved,
''' saves it between two log lines, and maps the "ns" prefix to a fixed namespace URI on a
''' caller-created manager. The plain string loader leaves the manager untouched, so XPath run
''' through it must use unprefixed names.
''' </summary>
Module ProcessFiles

    Public Sub LoadXMLFile(ByVal strFileName As String, ByRef oDoc As System.Xml.XmlDocument, ByRef nsmgr As Xml.XmlNamespaceManager)
        oDoc.PreserveWhitespace = True
        oDoc.Load(strFileName)
        SetNameSpace(nsmgr)
    End Sub

    Public Sub LoadXMLstring(ByVal strXML As String, ByRef oDoc As System.Xml.XmlDocument, ByRef nsmgr As Xml.XmlNamespaceManager)
        oDoc.PreserveWhitespace = True
        oDoc.LoadXml(strXML)
    End Sub

    Public Sub LoadXMLstringWithNameSpace(ByVal strXML As String, ByRef oDoc As System.Xml.XmlDocument, ByRef nsmgr As Xml.XmlNamespaceManager)
        oDoc.PreserveWhitespace = True
        oDoc.LoadXml(strXML)
        SetNameSpace(nsmgr)
    End Sub

    Public Sub SaveXMLFile(ByVal oDoc As System.Xml.XmlDocument, ByVal strOutputFile As String)
        WriteLog("Outputting XML file...")
        oDoc.Save(strOutputFile)
        WriteLog("Output complete.")
    End Sub

    Public Sub SetNameSpace(ByRef nsmgr As Xml.XmlNamespaceManager)
        nsmgr.AddNamespace("ns", "http://www.authorit.com/xml/authorit")
    End Sub

End Module
