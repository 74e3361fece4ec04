Public Class AitextrasObjectType

    ''' <summary>
    ''' The kinds of object a favourite holds. Each value is also the index of its icon in the list
    ''' that SetupObjectIcons fills, and Topic, Hyperlink and FileObject carry the numbers of the
    ''' API's AuthorIT.API.Dto.ObjectType, which favourites copy into this type.
    ''' </summary>
    Public Enum ObjectType
        Topic = 0
        Folder = 1
        Variable = 2
        Hyperlink = 3
        FileObject = 4
    End Enum

    ''' <summary>
    ''' Fills the list with one icon per ObjectType value, in the order of the values. The art is
    ''' not part of the project, so each icon is a blank placeholder.
    ''' </summary>
    Public Sub SetupObjectIcons(ByVal ObjectIcons As ImageList)
        ObjectIcons.Images.Clear()
        For Each ThisType As ObjectType In [Enum].GetValues(GetType(ObjectType))
            ObjectIcons.Images.Add(ThisType.ToString, New Bitmap(16, 16))
        Next
    End Sub

End Class
