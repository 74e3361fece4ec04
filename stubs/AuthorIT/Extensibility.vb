' Stand-in for the host's extensibility API (AuthorIT.Extensibility), written for this project so that
' the plug-in builds and runs without the host. It is not the host's code; see README.

Namespace AuthorIT.Extensibility

    ''' <summary>
    ''' Marks the class that the host loads. The host creates it with New(AitApplicationProxy).
    ''' </summary>
    Public Interface IPlugin
    End Interface

    Public Enum TargetForm
        DocumentViewerView
    End Enum

    Public Enum ObjectType
        None
        Topic
    End Enum

    Public Enum RefreshType
        Modified
    End Enum

    Public Enum AitObjectType
        TopicNode
        Hyperlink
        FileObject
        Variable
    End Enum

    Public Enum SelectionBehaviour
        SelectionAfterInserted
    End Enum

    ''' <summary>
    ''' What the host hands to a command: the open library (a file, or a SQL Server database), the
    ''' signed-in user and the objects selected in the library.
    ''' </summary>
    Public Class AuthoritEventArgs
        Inherits EventArgs
        Public Property LibraryPath As String
        Public Property SqlServername As String
        Public Property SqlDatabase As String
        Public Property SqlUsername As String
        Public Property SqlPassword As String
        Public Property Username As String
        Public Property Password As String
        Public Property SelectedObjectIDs As New List(Of Integer)
    End Class

    ''' <summary>
    ''' A command the plug-in registers: its name and what runs when it is clicked.
    ''' </summary>
    Public MustInherit Class PluginAddArgs
        Public Property PluginName As String
        Public Property OnClick As EventHandler(Of AuthoritEventArgs)
    End Class

    Public Class ToolbarAddArgs
        Inherits PluginAddArgs
        Public Property TargetForm As TargetForm
        Public Property TargetGroupName As String
        Public Property TargetButtonName As String
        Public Property IconImage As System.Drawing.Image
    End Class

    ''' <summary>
    ''' SelectedObjectsMax of 0 sets no upper limit.
    ''' </summary>
    Public Class ContextMenuAddArgs
        Inherits PluginAddArgs
        Public Property SelectedObjectsMin As Integer
        Public Property SelectedObjectsMax As Integer
        Public Property SelectedObjectsTypes As ObjectType()
        Public Property SelectedObjectsSameType As Boolean
    End Class

    Public Class ObjectRefreshArgs
        Public Property ObjectID As Integer
        Public Property Reason As RefreshType
    End Class

    ''' <summary>
    ''' An object, or Text, to insert at the cursor of the open topic. A topic with TopicPaste set is
    ''' pasted as text; otherwise it is embedded.
    ''' </summary>
    Public Class TextInsertArgs
        Public Property InsertParagraph As Boolean
        Public Property ObjectID As Integer
        Public Property ObjectType As AitObjectType
        Public Property TopicPaste As Boolean
        Public Property SelectionBehaviour As SelectionBehaviour
        Public Property Text As String
    End Class

    ''' <summary>
    ''' The host's side of the plug-in: it keeps the commands that the plug-in registers, so that
    ''' the host can list and run them, and raises an event for each request made of the host.
    ''' </summary>
    Public Class AitApplicationProxy
        Public ReadOnly Property ToolbarButtons As New List(Of ToolbarAddArgs)
        Public ReadOnly Property ContextMenuCommands As New List(Of ContextMenuAddArgs)
        Public Event TextInserted(args As TextInsertArgs)
        Public Event ObjectRefreshed(args As ObjectRefreshArgs)

        Public Sub AddPluginToToolbar(args As ToolbarAddArgs)
            ToolbarButtons.Add(args)
        End Sub

        Public Sub AddPluginToObjectContextMenu(args As ContextMenuAddArgs)
            ContextMenuCommands.Add(args)
        End Sub

        Public Sub InsertText(args As TextInsertArgs)
            RaiseEvent TextInserted(args)
        End Sub

        Public Sub RefreshObject(args As ObjectRefreshArgs)
            RaiseEvent ObjectRefreshed(args)
        End Sub
    End Class

    ''' <summary>
    ''' A panel that the host docks in its window.
    ''' </summary>
    Public Class ContentPanel
        Inherits System.Windows.Forms.UserControl
    End Class

    Public Class ProofingEventArgs
        Inherits EventArgs
    End Class

    Public Class TopicTextEditor
    End Class

End Namespace
