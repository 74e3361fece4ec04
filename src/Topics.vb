''' <summary>
''' One entry of a container topic's re-use list: the topic, and whether it is embedded
''' (ReUse.ACTION_EMBED) or pasted as text (ReUse.ACTION_PASTE).
''' </summary>
Public Class Topics
    Public Property ID As Integer
    Public Property Description As String
    Public Property Action As String
End Class
