''' <summary>
''' One line of "Find and replace re-use topics": the topic ID to find and the ID that replaces it.
''' An empty ReplaceText removes the topic from the list.
''' </summary>
Public Class FindReplacePair
    Public Property FindText As String
    Public Property ReplaceText As String
End Class
