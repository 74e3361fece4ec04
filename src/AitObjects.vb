''' <summary>
''' Holds one library object's ID, type, action, public and private descriptions, folder ID and
''' folder open flag, and turns them into the label for its tree node. Each setter stores its value
''' as given, with no checks. NodeText reads the fields each time it is called, so the label always
''' reflects the values set last.
''' </summary>
Public Class AitObjects

    Private pObjectId As Integer
    Private pObjectType As AitextrasObjectType.ObjectType
    Private pAction As String
    Private pDescription As String
    Private pPrivateDescription As String
    ''' <summary>
    ''' Starts at 0 until FolderID is set.
    ''' </summary>
    Private pFolderID As Integer = 0
    Private pFolderOpen As Boolean

    Public Property ObjectID() As Integer
        Get
            Return pObjectId
        End Get
        Set(ID As Integer)
            pObjectId = ID
        End Set
    End Property

    Public Property ObjectType() As AitextrasObjectType.ObjectType
        Get
            Return pObjectType
        End Get
        Set(ObjectType As AitextrasObjectType.ObjectType)
            pObjectType = ObjectType
        End Set
    End Property

    Public Property Action() As String
        Get
            Return pAction
        End Get
        Set(sAction As String)
            pAction = sAction
        End Set
    End Property

    Public Property Description() As String
        Get
            Return pDescription
        End Get
        Set(sObjectStatusDescription As String)
            pDescription = sObjectStatusDescription
        End Set
    End Property

    Public Property PrivateDescription() As String
        Get
            Return pPrivateDescription
        End Get
        Set(sObjectPrivateDescription As String)
            pPrivateDescription = sObjectPrivateDescription
        End Set
    End Property

    Public Property FolderID() As Integer
        Get
            Return pFolderID
        End Get
        Set(iFolderID As Integer)
            pFolderID = iFolderID
        End Set
    End Property

    Public Property FolderOpen() As Boolean
        Get
            Return pFolderOpen
        End Get
        Set(bFolderOpen As Boolean)
            pFolderOpen = bFolderOpen
        End Set
    End Property

    Public ReadOnly Property NodeText() As String
        Get
            Dim sTreeNodeText As String

            ' Chooses the label by object type. Description is never part of the label; only
            ' PrivateDescription is.
            Select Case ObjectType
                Case AitextrasObjectType.ObjectType.Topic
                    ' Example: private description "Intro", ID 12 and action "Embed" give "Intro
                    ' (12) [Embed]". A Nothing string joins as empty text.
                    sTreeNodeText = pPrivateDescription & " (" & pObjectId & ") [" & pAction & "]"
                Case AitextrasObjectType.ObjectType.Folder
                    sTreeNodeText = pPrivateDescription
                Case AitextrasObjectType.ObjectType.Variable
                    sTreeNodeText = pPrivateDescription
                Case Else
                    ' Types other than topic, folder and variable show the ID but no action, for
                    ' example "Intro (12)".
                    sTreeNodeText = pPrivateDescription & " (" & pObjectId & ")"
            End Select
            Return sTreeNodeText
        End Get
    End Property

End Class
