' Stand-in for the host's API data types (AuthorIT.API.Dto, AuthorIT.API.Models.Enums), written for
' this project so that the plug-in builds and runs without the host. It is not the host's code; see
' README.

Namespace AuthorIT.API.Dto

    ''' <summary>
    ''' Topic, Hyperlink and FileObject carry the numbers of the plug-in's own
    ''' AitextrasObjectType.ObjectType, which the favourites copy these values into.
    ''' </summary>
    Public Enum ObjectType
        Topic = 0
        Hyperlink = 3
        FileObject = 4
        Book = 5
        Style = 6
    End Enum

    ''' <summary>
    ''' OK and Success are the same result under two names.
    ''' </summary>
    Public Enum LoginResult
        Success = 0
        OK = 0
        Failed = 1
    End Enum

    Public Enum ObjectSearchField
        Type
        Description
    End Enum

    Public Enum ObjectListSort
        Description
    End Enum

    Public Enum SortDirection
        Ascending
        Descending
    End Enum

    Public Enum ObjectRelationship
        Parents
    End Enum

    Public Enum VariableType
        Text
        FileObject
    End Enum

    Public Class LoginResponse
        Public Property Result As LoginResult
        Friend Property Message As String

        Public Overrides Function ToString() As String
            Return Result.ToString & ": " & Message
        End Function
    End Class

    Public Class ObjectBrief
        Public Property ObjectId As Integer
        Public Property Description As String
        Public Property ObjectType As ObjectType
        Public Property VariantParentId As Integer
    End Class

    Public Class Topic
        Public Property ObjectId As Integer
        Public Property Description As String
        Public Property PrintHeading As String
        Public Property WebHeading As String
        Public Property HelpHeading As String
    End Class

    Public Class Variable
        Public Property VariableId As Integer
        Public Property Name As String
        Public Property DisplayName As String
        Public Property Value As String
        Public Property VariableType As VariableType
        Public Property IsVariantCriteria As Boolean
    End Class

    Public Class VariableAssignment
        Public Property VariableId As Integer
        Public Property ObjectId As Integer
        Public Property Value As String
    End Class

    Public Class ObjectSearchCriteria
        Public Property Field As ObjectSearchField
        Public Property Value As String
    End Class

    Public Class StyleInfoItem
        Public Property Id As Integer
        Public Property Description As String
    End Class

    Public Class LibraryInformation
        Public Property Name As String
        Public Property CompanyName As String
        Public Property ActiveUsers As Integer
    End Class

    Public Class Hyperlink
        Public Property ObjectId As Integer
        Public Property WebTargets As New List(Of HyperlinkWebTarget)
    End Class

    Public Class HyperlinkWebTarget
        Public Property Description As String
        Public Property Url As String
    End Class

End Namespace

Namespace AuthorIT.API.Models.Enums

    Public Enum StyleType
        Paragraph
        Character
    End Enum

End Namespace
