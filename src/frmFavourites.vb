' Keeps a per-library list of favourite objects, grouped in one level of folders in a tree view,
' and lets the user add, reorder, rename, delete and insert them into the active topic. On load
' the form logs in through the API, reads a JSON dictionary keyed by library name from the user
' settings, flattens the current library's entry into ObjectList and builds the tree from it.
' Entries for other libraries stay untouched in FavouritesLibraryData. Edits work on the tree
' nodes, whose Tag holds each AitObjects, and SaveItemsToStorage then rebuilds the current
' library's entry from the tree and writes the whole dictionary back to settings. An item belongs
' to the folder whose ObjectID equals its FolderID, and saving resets that ID from the node's
' parent; closing only hides the form, so its state survives between showings.
Imports System.ComponentModel
Imports AuthorIT.API
Imports AuthorIT.API.Configuration
Imports AuthorIT.API.Services
Imports AuthorIT.Extensibility
Imports Newtonsoft.Json

Public Class frmFavourites
    Public _proxy As AitApplicationProxy            'Used when inserting objects
    ''' <summary>
    ''' IsTrial with TRIAL_LIMIT caps how many top-level nodes may exist before AddItem refuses new
    ''' objects; the count is worked through in AddItem.
    ''' </summary>
    Public IsTrial As Boolean
    Public LibraryName As String
    Private TRIAL_LIMIT = 2

    Private ListUpdated As Boolean
    ''' <summary>
    ''' Flat list in the order folder, then that folder's items. PopulateTreeViewWithObjects needs
    ''' this order to attach each item to a folder already in the tree.
    ''' </summary>
    Private ObjectList As New List(Of AitObjects)
    ''' <summary>
    ''' All saved favourites keyed by library name. Only the LibraryName entry is read into the tree
    ''' or replaced on save, so entries for other libraries pass through unchanged.
    ''' </summary>
    Private FavouritesLibraryData As Dictionary(Of String, List(Of AitObjects))
    Private FavoriteData As Dictionary(Of String, List(Of AitObjects))
    Private objectService As ObjectCommon
    Private variableService As Variable
    Private ObjectIcons As New ImageList()

    Private libraryAlias As String = "MainLibrary"
    Public libraryConfigList As LibraryConfigurationList
    Private AitAuth As AuthoritAuthentication
    Public response As AuthorIT.API.Dto.LoginResponse
    Public Username, Password As String
    Private Const DEFAULT_FOLDER_NAME As String = "My favourites"

    ''' <summary>
    ''' WithEvents lets the Tick handler follow whichever Timer the field holds; when the Load
    ''' handler assigns a new instance, VB moves the handler to it.
    ''' </summary>
    Private WithEvents ReauthenticateTimer As New Timer

    Private Sub frmFavourites_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Show window in top left corner of screen
        Left = 0
        Top = 0
        ListUpdated = False

        ' libraryConfigList, Username and Password are public fields read here, so the caller sets
        ' them before the form loads. This one context supplies the authentication, object and
        ' variable services.
        Dim context = New AuthorIT.API.ApplicationContext(libraryConfigList)
        Dim authService = context.GetServiceInstance(Of Authentication)()
        AitAuth = New AuthoritAuthentication(context, authService, libraryAlias, Username, Password)

        ' Replaces the instance created at the field. 6000 ms gives a tick every six seconds, each
        ' passing the public response field to ReAuthenitcateIfNessary. The timer starts before
        ' the login below, so it ticks even when that login fails.
        ReauthenticateTimer = New Timer()
        ReauthenticateTimer.Interval = 6000
        ReauthenticateTimer.Start()
        ' The tree uses ObjectIcons, and node image indexes are taken straight from each object's
        ' ObjectType value.
        Dim aitObjectType = New AitextrasObjectType
        aitObjectType.SetupObjectIcons(ObjectIcons)

        KeyPreview = True


        Try


            ' A blank DebugLevel setting leaves the global DEBUG_LEVEL as it is.
            If My.Settings.DebugLevel <> "" Then
                DEBUG_LEVEL = My.Settings.DebugLevel
            End If

            ' A failed login shows the result and returns at once. The services stay Nothing, the
            ' saved window settings are not applied and no favourites are loaded.
            Dim resp As AuthorIT.API.Dto.LoginResponse = authService.Login(libraryAlias, Username, Password)

            If resp.Result <> AuthorIT.API.Dto.LoginResult.OK Then
                MsgBox("Cannot connect: " & resp.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Return
            End If
            objectService = context.GetServiceInstance(Of ObjectCommon)()
            variableService = context.GetServiceInstance(Of AuthorIT.API.Services.Variable)()


            With treAitObjects
                .FullRowSelect = True
                .ImageList = ObjectIcons
            End With
            'ImageIndex as index of icon 


            'Set default properties from settings
            KeepWindowOnTopToolStripMenuItem.Checked = My.Settings.DefFavWindowKeepOnTop
            ' SetTopMostWindowProperty reads the menu check mark, so the check has to be set from
            ' settings first.
            SetTopMostWindowProperty()
            Size = My.Settings.DefFavWindowSize
            Location = My.Settings.DefFavWindowLocation

            ' Called after the saved size and location are applied, so it acts on the final window
            ' bounds.
            PutFormOnScreen(Me)

            'Load favourites
            Dim JSONData = My.Settings.Favourites
            ' ObjectList is passed ByRef, so the list the method builds replaces this field.
            LoadItemsFromStorage(ObjectList, JSONData)
            PopulateTreeViewWithObjects(ObjectList)

            txtTopicsToEmbed.Focus()
        Catch ex As Exception
            WriteLogDebugWithException(1, "Error loading window: " & ex.Message, ex)
        End Try
    End Sub

    Private Sub Timer_Tick() Handles ReauthenticateTimer.Tick
        AitAuth.ReAuthenitcateIfNessary(response)

    End Sub

    ''' <summary>
    ''' Parses the JSON into FavouritesLibraryData and rebuilds ObjectList from the LibraryName
    ''' entry only, filling blank fields with defaults on the way. Input that trims to empty starts
    ''' a fresh dictionary. Both that case and a library with no saved items end with just the
    ''' default folder, ID 1.
    ''' </summary>
    Private Sub LoadItemsFromStorage(ByRef ObjectList As List(Of AitObjects), JSONData As String)

        WriteLogDebug(1, "Loading favourites")
        WriteLogDebug(3, "JSONData: " & JSONData)

        Try
            ' Parsing happens before ObjectList is reset, so JSON that fails to parse goes to the
            ' catch and leaves the caller's list as it was.
            Dim SavedFavouritesFromJSON = JsonConvert.DeserializeObject(Of Dictionary(Of String, List(Of AitObjects)))(JSONData)
            ' This assignment replaces the caller's list through ByRef. The parameter hides the
            ' field of the same name.
            ObjectList = New List(Of AitObjects)


            If JSONData.Trim = "" Then
                'No saved data
                FavouritesLibraryData = New Dictionary(Of String, List(Of AitObjects))
                WriteLogDebug(1, "Adding default folder: ")

                ObjectList.Add(GetDefaultFolder())
            Else
                WriteLogDebug(1, "Data: " & JSONData)
                FavouritesLibraryData = SavedFavouritesFromJSON

                If FavouritesLibraryData.Count > 0 Then
                    If FavouritesLibraryData.ContainsKey(LibraryName) Then
                        Dim LibraryFavourites As List(Of AitObjects) = FavouritesLibraryData(LibraryName)
                        If LibraryFavourites.Count > 0 Then
                            WriteLogDebug(1, "Found favourites for this library: " & LibraryFavourites.Count)
                            ' Defaults for entries saved without these fields: a blank private
                            ' description takes the shared Description, and a blank Action becomes
                            ' Embed for topics and Paste for every other type, folders included. A
                            ' FolderID of 0 is moved into folder 1, the ID GetDefaultFolder uses.
                            For Each ThisObject As AitObjects In LibraryFavourites
                                'Add objects
                                'Update defaults if not enabled.
                                If ThisObject.PrivateDescription = "" Then
                                    ThisObject.PrivateDescription = ThisObject.Description
                                End If
                                If ThisObject.Action = "" Then
                                    If ThisObject.ObjectType = AitextrasObjectType.ObjectType.Topic Then
                                        ThisObject.Action = "Embed"
                                    Else
                                        ThisObject.Action = "Paste"
                                    End If
                                End If
                                If ThisObject.FolderID = 0 Then
                                    ThisObject.FolderID = 1
                                End If
                                WriteLogDebug(1, "Adding object to Favourites: " & ThisObject.ObjectID)
                                ' A fresh AitObjects carries over only the seven properties
                                ' listed. Any other property of the saved entry is not kept in
                                ' ObjectList.
                                ObjectList.Add(
                                New AitObjects With {
                                .ObjectID = ThisObject.ObjectID,
                                .FolderID = ThisObject.FolderID,
                                .FolderOpen = ThisObject.FolderOpen,
                                .Description = ThisObject.Description,
                                .PrivateDescription = ThisObject.PrivateDescription,
                                .Action = ThisObject.Action,
                                .ObjectType = ThisObject.ObjectType})
                            Next
                        Else
                            WriteLogDebug(1, "No favourites for this library.")
                        End If
                    Else
                        WriteLogDebug(1, "No favourites for this library: " & LibraryName)
                    End If

                End If
            End If

            'Add default folder if no objects
            If ObjectList.Count < 1 Then
                ' Reached both when the library has no entry and when its entry is an empty list,
                ' so the tree starts with a folder to add into.
                WriteLogDebug(1, "No objects. Adding default folder: ")
                ObjectList.Add(GetDefaultFolder())
            End If
        Catch ex As Exception
            MsgBox("Error loading favourites. ",
                       MsgBoxStyle.OkOnly, APP_NAME)
            WriteLogDebugWithException(1, "Error loading favourites. " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the current library's entry from the tree, not from ObjectList, so node order,
    ''' expansion and parent folders as shown become the saved data. It writes the whole dictionary,
    ''' other libraries included, to the Favourites setting as indented JSON and clears ListUpdated.
    ''' Each add, move, delete, rename and toggle calls this after changing the tree.
    ''' </summary>
    Private Sub SaveItemsToStorage()
        Dim objNode As TreeNode
        Dim TempObject As AitObjects
        Dim SavedObjectList As New List(Of AitObjects)

        WriteLogDebug(1, "Saving favourites")
        'Library Name
        'List of objects
        Try


            ' Walks only two levels. Each folder is written followed by its items, the order
            ' PopulateTreeViewWithObjects needs when it reads the list back.
            For Each objNode In treAitObjects.Nodes
                TempObject = objNode.Tag
                ' FolderOpen is taken from the node at save time. Expanding or collapsing a folder
                ' on its own is stored only when some later action saves.
                TempObject.FolderOpen = objNode.IsExpanded
                WriteLogDebug(5, "Saving item..." & TempObject.Description)
                SavedObjectList.Add(TempObject)
                For Each subNode In objNode.Nodes
                    Dim TempSubObject As AitObjects = subNode.Tag
                    ' An item's FolderID is reset here to its parent folder's ObjectID, so a node
                    ' moved between folders is saved under its new folder. For example, an item
                    ' moved from folder 1 into folder 3 is saved with FolderID 3.
                    TempSubObject.FolderID = TempObject.ObjectID
                    WriteLogDebug(5, "Saving sub item..." & TempSubObject.Description)
                    SavedObjectList.Add(TempSubObject)
                Next
            Next

            'Add to the dictionary of favourites in the library.

            If FavouritesLibraryData.ContainsKey(LibraryName) Then
                FavouritesLibraryData(LibraryName) = SavedObjectList
            Else
                FavouritesLibraryData.Add(LibraryName, SavedObjectList)
            End If


            'Can add serialisation options later if needed
            Dim SavedFavourites As String = JsonConvert.SerializeObject(FavouritesLibraryData, Formatting.Indented)
            ' Saving persists the user setting, so frmFavourites_Load reads the same JSON back in
            ' the next session.
            My.Settings.Favourites = SavedFavourites
            My.Settings.Save()


            ListUpdated = False
            WriteLogDebug(1, "Data: " & SavedFavourites)
        Catch ex As Exception
            MsgBox("Error saving favourites. ",
                       MsgBoxStyle.OkOnly, APP_NAME)
            WriteLogDebugWithException(1, "Error saving favourites. " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Folders become top-level nodes. Every other entry goes under each top-level node whose
    ''' ObjectID equals its FolderID. An item listed before its folder, or whose FolderID matches no
    ''' folder, finds no parent and is left out of the tree, and so out of the next save. Expansion
    ''' is applied after all nodes exist.
    ''' </summary>
    Private Sub PopulateTreeViewWithObjects(ByRef ObjectList As List(Of AitObjects))
        treAitObjects.Nodes.Clear()

        ' Add the objects
        For Each ThisAitObject In ObjectList
            Dim n As New TreeNode
            ' The ObjectType value is used directly as the icon index in ObjectIcons.
            n.ImageIndex = ThisAitObject.ObjectType
            n.SelectedImageIndex = ThisAitObject.ObjectType

            n.Tag = ThisAitObject
            n.Text = ThisAitObject.NodeText

            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                treAitObjects.Nodes.Add(n)
            Else
                'topic
                For Each ThisTreeNode As TreeNode In treAitObjects.Nodes
                    ' Only top-level nodes are searched, so folders hold items but not other
                    ' folders.
                    If DirectCast(ThisTreeNode.Tag, AitObjects).ObjectID = ThisAitObject.FolderID Then
                        ThisTreeNode.Nodes.Add(n)
                    End If
                Next
            End If
        Next

        ' Expand where needed
        For Each nd As TreeNode In treAitObjects.Nodes
            If DirectCast(nd.Tag, AitObjects).FolderOpen Then
                nd.Expand()
            Else
                nd.Collapse()
            End If
        Next

        ListHasBeenUpdated()
    End Sub

    ''' <summary>
    ''' Resolves the entries typed in the text box through ExtractObjectss, adds each result to the
    ''' tree next to the selection, puts the unresolved entries back in the box and saves.
    ''' </summary>
    Private Sub AddItem()
        Dim ObjectList = New List(Of AitObjects)

        AitAuth.ReAuthenitcateIfNessary(response)

        ' Counts top-level nodes only. With TRIAL_LIMIT 2 the test is Count > 1: with one folder
        ' adds still work, and with two folders every further add is refused.
        If IsTrial And (treAitObjects.Nodes.Count > TRIAL_LIMIT - 1) Then
            MsgBox("Trial Limit of " & TRIAL_LIMIT & " objects exceeded. Cannot add any more objects.", MsgBoxStyle.Exclamation, "Plugin Error")
            Return
        End If

        Dim MissingTopicList As New List(Of String)
        Dim ThisAitObject As AitObjects
        Dim strMissingTopic As String
        Dim PreviousFolderID As Integer = 1

        If treAitObjects.Nodes.Count = 0 Then
            MsgBox("You must create at least one folder before adding a favourite.", MsgBoxStyle.OkOnly, APP_NAME)
            Return
        End If
        ' With no selection the first visible node, TopNode, supplies the ID. Otherwise the
        ' selected node's ObjectID is used, which is a folder ID only when a folder is selected;
        ' SaveItemsToStorage later resets FolderID from the node's actual parent.
        If treAitObjects.SelectedNode Is Nothing Then
            'Root selected, add to top folder
            PreviousFolderID = DirectCast(treAitObjects.TopNode.Tag, AitObjects).ObjectID
        Else
            'Following selected, add to same folder.
            PreviousFolderID = DirectCast(treAitObjects.SelectedNode.Tag, AitObjects).ObjectID
        End If

        ' Besides returning the objects, the call leaves the entries it places in
        ' MissingTopicList, which are written back to the text box below.
        ObjectList = ExtractObjectss(objectService, variableService, txtTopicsToEmbed.Text, False, MissingTopicList)

        For Each ThisAitObject In ObjectList
            ThisAitObject.FolderID = PreviousFolderID
            WriteLogDebug(1, "Inserting in folder: " & ThisAitObject.FolderID)
            ' AddItemToTree selects each node it adds, so later objects in the same batch go in
            ' after the previous one and keep their order.
            AddItemToTree(ThisAitObject)
        Next
        treAitObjects.Focus()

        ' Entries left in MissingTopicList replace the text, joined by commas: A and B give "A,B".
        ' With none, the box is left empty.
        txtTopicsToEmbed.Text = ""
        For Each strMissingTopic In MissingTopicList
            If txtTopicsToEmbed.Text = "" Then
                txtTopicsToEmbed.Text = strMissingTopic
            Else
                txtTopicsToEmbed.Text = txtTopicsToEmbed.Text & "," & strMissingTopic
            End If
        Next

        SaveItemsToStorage()

        txtTopicsToEmbed.SelectAll()
    End Sub

    ''' <summary>
    ''' A selected folder, or the last top-level node when nothing is selected, gets the node at the
    ''' end of its children. A selected item gets the new node right after it in the same folder.
    ''' AddItem has already returned for an empty tree, so Nodes.Count - 1 is at least 0. The new
    ''' node becomes the selection.
    ''' </summary>
    Private Sub AddItemToTree(ByRef ThisAitObject As AitObjects)
        'When adding an item it needs to go into the right folder

        Dim ThisTreeNode As New TreeNode
        ThisTreeNode.ImageIndex = ThisAitObject.ObjectType
        ThisTreeNode.SelectedImageIndex = ThisAitObject.ObjectType

        ThisTreeNode.Tag = ThisAitObject
        ThisTreeNode.Text = ThisAitObject.NodeText

        Dim SelectedTreeNode As TreeNode
        If treAitObjects.SelectedNode Is Nothing Then
            'Add to last node
            SelectedTreeNode = treAitObjects.Nodes.Item(treAitObjects.Nodes.Count - 1)
        Else
            SelectedTreeNode = treAitObjects.SelectedNode
        End If

        If SelectedTreeNode.Parent Is Nothing Then
            SelectedTreeNode.Nodes.Add(ThisTreeNode)
        Else
            SelectedTreeNode.Parent.Nodes.Insert(SelectedTreeNode.Index + 1, ThisTreeNode)
        End If

        treAitObjects.SelectedNode = ThisTreeNode
    End Sub

    ''' <summary>
    ''' The new folder ID is one more than the highest folder ID in the tree: folders 1 and 3 give
    ''' 4, and an empty tree gives 1. Taking the highest rather than the count keeps the ID clear of
    ''' gaps left by deleted folders; with folders 1 and 3 the count would give 3 again. The folder
    ''' is then selected and saved.
    ''' </summary>
    Private Sub AddFolder(FolderName As String)
        Dim IntHighestFolderID As Integer = 0

        For Each ThisNode As TreeNode In treAitObjects.Nodes
            Dim ThisFolderObject As AitObjects
            ThisFolderObject = ThisNode.Tag
            If ThisFolderObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                WriteLogDebug(3, "    " & ThisFolderObject.ObjectID)
                If ThisFolderObject.ObjectID >= IntHighestFolderID Then
                    IntHighestFolderID = ThisFolderObject.ObjectID
                End If
            End If
        Next
        WriteLogDebug(1, "Previous ID: " & IntHighestFolderID)
        IntHighestFolderID = IntHighestFolderID + 1

        WriteLogDebug(1, "Adding new folder with ID: " & IntHighestFolderID)

        Dim ThisAitObject As New AitObjects
        ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder
        ThisAitObject.Description = FolderName
        ThisAitObject.PrivateDescription = FolderName
        ThisAitObject.ObjectID = IntHighestFolderID

        Dim ThisTreeNode As New TreeNode 'folder

        ThisTreeNode.Tag = ThisAitObject
        ThisTreeNode.Text = ThisAitObject.NodeText

        Dim SelectedTreeNode As TreeNode
        If treAitObjects.SelectedNode Is Nothing Then
            WriteLogDebug(1, "None selected")
            treAitObjects.Nodes.Add(ThisTreeNode)
            WriteLogDebug(1, "done")
        Else
            WriteLogDebug(1, "selected")
            'Add to end for folders
            SelectedTreeNode = treAitObjects.SelectedNode
            If SelectedTreeNode.Parent IsNot Nothing Then
                ' When an item is selected its folder is used instead, so the new folder goes
                ' among the top-level nodes right after that folder; with nothing selected it goes
                ' at the end.
                SelectedTreeNode = SelectedTreeNode.Parent
            End If
            treAitObjects.Nodes.Insert(SelectedTreeNode.Index + 1, ThisTreeNode)
        End If

        treAitObjects.SelectedNode = ThisTreeNode
        treAitObjects.Focus()

        SaveItemsToStorage()
    End Sub

    ''' <summary>
    ''' Removes the selected node only when it has no children, so a folder must be emptied first
    ''' while items delete at once. The previous sibling becomes the selection. If the last node
    ''' goes, a default folder is added back so the tree is not left empty, and the result is saved.
    ''' </summary>
    Public Sub DeleteItem()
        ListHasBeenUpdated()

        Try
            If treAitObjects.SelectedNode Is Nothing Then Return
            WriteLogDebug(2, "Attempting to delete folder: " & treAitObjects.SelectedNode.Text)

            If treAitObjects.SelectedNode.Nodes.Count > 0 Then
                MsgBox("The Folder must be empty before you can delete it.", MsgBoxStyle.OkOnly, APP_NAME)
                Return
            End If

            WriteLogDebug(1, "Deleting: " & treAitObjects.SelectedNode.Text)

            Dim NewSelectedNode As TreeNode = Nothing
            ' PrevNode is read before Remove, while the node is still in the tree. For the first
            ' node it is Nothing, and the selection is left to the tree.
            If treAitObjects.Nodes IsNot Nothing Then NewSelectedNode = treAitObjects.SelectedNode.PrevNode
            treAitObjects.SelectedNode.Remove()
            If NewSelectedNode IsNot Nothing Then treAitObjects.SelectedNode = NewSelectedNode

            If treAitObjects.Nodes.Count < 1 Then
                WriteLogDebug(2, "Adding default folder")
                ' AddFolder saves on its own; the save below runs as well.
                AddFolder(DEFAULT_FOLDER_NAME)
            End If

            SaveItemsToStorage()

            treAitObjects.Focus()

        Catch ex As Exception
            WriteLogDebugWithException(1, "DeleteItem has thrown an exception: " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A folder moves one place among the top-level nodes and stops at either end. An item moves
    ''' one place within its folder. At the top it goes to the end of the previous folder, and at
    ''' the bottom to the start of the next one; it stays put when there is no such folder.
    ''' Exceptions are only logged, at level 3, and not shown to the user.
    ''' </summary>
    Private Sub MoveItemsInListView(ByRef treTreeView As TreeView, ByVal blnMoveUp As Boolean)

        Try
            WriteLogDebug(3, "Moving up?: " & blnMoveUp)

            If treTreeView.SelectedNode IsNot Nothing Then
                Dim SelectedTreeNode As TreeNode = treTreeView.SelectedNode

                If treTreeView.SelectedNode.Parent Is Nothing Then
                    'Moving a folder
                    WriteLogDebug(3, "Moving a folder (top level item)")
                    Dim FromIndex As Integer =
                        treTreeView.SelectedNode.Index
                    ' ToIndex is the end the node is moving towards: 0 for up, the last index for
                    ' down. Equal indexes mean there is no room to move.
                    Dim ToIndex As Integer = treTreeView.Nodes.Count - 1
                    If blnMoveUp Then ToIndex = 0

                    If FromIndex = ToIndex Then
                        'ThisListViewItem Is the top/bottom 
                        WriteLogDebug(3, "Already at extreme - not moving")
                        Return
                    End If

                    ' Insert positions count after the Remove. Moving B down in A, B, C removes it
                    ' to leave A, C and inserts at 1 + 1 = 2, giving A, C, B. Moving up inserts at
                    ' FromIndex - 1, before the node that was above.
                    treTreeView.SelectedNode.Remove()
                    If blnMoveUp Then
                        treTreeView.Nodes.Insert(FromIndex - 1, SelectedTreeNode)
                    Else
                        treTreeView.Nodes.Insert(FromIndex + 1, SelectedTreeNode)
                    End If
                    WriteLogDebug(3, "Finished moving folder")

                    'YIKES. Hacky. Need to have the index of the unselected node firing again. 
                    ' Seems like the reference to the selected node (SelectedTreeNode) gets blown away during the remove, but only after
                    '  the first time a node's been moved. 
                    ListHasBeenUpdated()
                    treTreeView.SelectedNode = (SelectedTreeNode)
                Else
                    'Moving an item within a folder
                    WriteLogDebug(3, "Moving an object (lower level item)")
                    Dim ParentNode As TreeNode = treTreeView.SelectedNode.Parent
                    Dim FromIndex As Integer =
                        treTreeView.SelectedNode.Index
                    Dim ToIndex As Integer = ParentNode.Nodes.Count - 1

                    If blnMoveUp Then ToIndex = 0

                    If FromIndex = ToIndex Then
                        'ThisListViewItem Is the top/bottom 
                        'Moving to another folder
                        WriteLogDebug(3, "Moving to another folder")
                        If blnMoveUp Then
                            If treTreeView.SelectedNode.Parent.PrevNode Is Nothing Then
                                WriteLogDebug(3, "There is not previous folder to move the object to")
                                ' This return, and those at the other ends, skip
                                ' SaveItemsToStorage because nothing moved.
                                Return
                            Else
                                'Move to end of previous folder
                                ParentNode = treTreeView.SelectedNode.Parent.PrevNode
                                treTreeView.SelectedNode.Remove()
                                ' Inserting at Count appends, so the item becomes the last one of
                                ' the previous folder; its FolderID is corrected when saved.
                                ParentNode.Nodes.Insert(ParentNode.Nodes.Count, SelectedTreeNode)
                            End If
                        Else
                            If treTreeView.SelectedNode.Parent.NextNode Is Nothing Then
                                WriteLogDebug(3, "There is not next folder to move the object to")
                                Return
                            Else
                                'Move to beginning of next folder
                                ParentNode = treTreeView.SelectedNode.Parent.NextNode
                                treTreeView.SelectedNode.Remove()
                                ParentNode.Nodes.Insert(0, SelectedTreeNode)
                            End If
                        End If

                    Else
                        treTreeView.SelectedNode.Remove()
                        If blnMoveUp Then
                            ParentNode.Nodes.Insert(FromIndex - 1, SelectedTreeNode)
                        Else
                            ParentNode.Nodes.Insert(FromIndex + 1, SelectedTreeNode)
                        End If
                        WriteLogDebug(3, "Finished updating")
                        ListHasBeenUpdated()
                        treTreeView.SelectedNode = (SelectedTreeNode)
                    End If
                    WriteLogDebug(3, "Finished moving object")
                    ListHasBeenUpdated()
                    treTreeView.SelectedNode = (SelectedTreeNode)
                End If
            End If
            ' Also runs when nothing is selected, rewriting the same data.
            SaveItemsToStorage()
            treTreeView.Focus()
        Catch ex As Exception
            WriteLogDebug(3, "MoveItemsInListView() has thrown an exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Folders are skipped. The boolean argument is True only when Action is exactly Embed, so
    ''' Paste or any other value is sent as False.
    ''' </summary>
    Public Sub InsertObjectIntoTopic()
        'Get the top of the list (if any items selected)

        'Create the Topic, then paste as text into the active Topic Properties window


        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim ThisItem As AitObjects = treAitObjects.SelectedNode.Tag
            If ThisItem.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                Return
            End If
            WriteLogDebug(2, "calling..")
            InsertObjectIntoTopicText(_proxy, ThisItem.ObjectID, ThisItem.ObjectType, ThisItem.Description, ThisItem.Action = "Embed")
        Else
            WriteLogDebug(1, "No item selected.")
        End If
    End Sub

    ''' <summary>
    ''' Variables put their PrivateDescription on the clipboard. Every other selected type, folders
    ''' included when reached through Ctrl+C, puts its ObjectID as text.
    ''' </summary>
    Private Sub CopyObjectID()
        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim ThisItem As AitObjects = treAitObjects.SelectedNode.Tag
            If ThisItem.ObjectType = AitextrasObjectType.ObjectType.Variable Then
                My.Computer.Clipboard.SetText(ThisItem.PrivateDescription)
            Else
                My.Computer.Clipboard.SetText(ThisItem.ObjectID)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Uses ID 1, the same ID LoadItemsFromStorage gives to items saved with FolderID 0.
    ''' </summary>
    Private Function GetDefaultFolder() As AitObjects
        Dim result = New AitObjects

        result.ObjectID = 1
        result.Description = DEFAULT_FOLDER_NAME
        result.PrivateDescription = DEFAULT_FOLDER_NAME
        result.Action = ""
        result.ObjectType = AitextrasObjectType.ObjectType.Folder
        Return result
    End Function

    ''' <summary>
    ''' Only topics switch between Embed and Paste. The node text is refreshed from NodeText so the
    ''' new action shows, and the change is saved.
    ''' </summary>
    Private Sub ToggleEmbedInsertAsTextToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Click
        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim ThisItem As AitObjects = treAitObjects.SelectedNode.Tag
            If ThisItem.ObjectType <> AitextrasObjectType.ObjectType.Topic Then Return

            If ThisItem.Action = "Embed" Then
                ThisItem.Action = "Paste"
            Else
                ThisItem.Action = "Embed"
            End If

            treAitObjects.SelectedNode.Text = ThisItem.NodeText


            SaveItemsToStorage()

        End If
    End Sub

    ''' <summary>
    ''' Called whenever the check mark may have changed, and after the description input box, which
    ''' clears TopMost while it is open.
    ''' </summary>
    Public Sub SetTopMostWindowProperty()
        If KeepWindowOnTopToolStripMenuItem.Checked Then
            TopMost = True
        Else
            TopMost = False
        End If
    End Sub


    ''' <summary>
    ''' ListUpdated is set on tree rebuilds, deletes and moves, and cleared after each save.
    ''' </summary>
    Private Sub ListHasBeenUpdated()
        ListUpdated = True
    End Sub

#Region "Buttons..."

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        'Just hide the dialog...
        Hide()
    End Sub

    ''' <summary>
    ''' Stores the window settings and favourites before hiding. CloseToolStripMenuItem_Click stores
    ''' only the keep-on-top choice.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'Just hide the dialog...
        My.Settings.DefFavWindowKeepOnTop = KeepWindowOnTopToolStripMenuItem.Checked
        My.Settings.DefFavWindowSize = Size
        My.Settings.DefFavWindowLocation = Location
        My.Settings.Save()
        SaveItemsToStorage()
        Hide()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        AddItem()
        txtTopicsToEmbed.Focus()
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveItemsInListView(treAitObjects, True)
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        MoveItemsInListView(treAitObjects, False)
    End Sub

    ''' <summary>
    ''' Enter adds the typed entries, the same as the Add button. e.Handled is not set, so the key
    ''' still reaches the text box.
    ''' </summary>
    Private Sub txtTopicsToEmbed_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTopicsToEmbed.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Add button action with enter
            AddItem()
        End If
    End Sub

    Private Sub btnInsert_Click(sender As Object, e As EventArgs) Handles btnInsert.Click
        InsertObjectIntoTopic()
    End Sub

    Private Sub lstviewObjects_DoubleClick(sender As Object, e As EventArgs)
        InsertObjectIntoTopic()
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemRemoveToolStripMenuItem.Click
        DeleteItem()
    End Sub

    Private Sub InsertIntoTopicToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemInsertIntoTopicToolStripMenuItem.Click
        InsertObjectIntoTopic()
    End Sub

    Private Sub CopyObjectCodeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemCopyObjectCodeToolStripMenuItem.Click
        CopyObjectID()
    End Sub

#End Region

    ''' <summary>
    ''' Closing is cancelled and the form is hidden, so the same instance with its tree and login
    ''' context is reused when shown again.
    ''' </summary>
    Private Sub frmFavourites_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Hide()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' All items are on for a selected non-folder object. The Embed/Paste toggle is on only for
    ''' topics, copy and insert are off for folders, and reset is off when both descriptions already
    ''' match. Everything is off with no selection.
    ''' </summary>
    Private Sub mnuTopics_Opening(sender As Object, e As CancelEventArgs) Handles mnuObjectsContext.Opening
        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim SelectedObject As AitObjects = treAitObjects.SelectedNode.Tag
            mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = True
            mnuItemCopyObjectCodeToolStripMenuItem.Enabled = True
            mnuItemInsertIntoTopicToolStripMenuItem.Enabled = True
            mnuItemRemoveToolStripMenuItem.Enabled = True
            mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Enabled = True
            mnuItemResetDescriptionToolStripMenuItem.Enabled = True

            If SelectedObject.ObjectType <> AitextrasObjectType.ObjectType.Topic Then mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
            If SelectedObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
                mnuItemCopyObjectCodeToolStripMenuItem.Enabled = False
                mnuItemInsertIntoTopicToolStripMenuItem.Enabled = False
            End If
            If SelectedObject.PrivateDescription = SelectedObject.Description Then
                'Reset description is redundant. 
                mnuItemResetDescriptionToolStripMenuItem.Enabled = False
            End If

        Else
            'No object selected
            mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
            mnuItemCopyObjectCodeToolStripMenuItem.Enabled = False
            mnuItemInsertIntoTopicToolStripMenuItem.Enabled = False
            mnuItemRemoveToolStripMenuItem.Enabled = False
            mnuItemResetDescriptionToolStripMenuItem.Enabled = False
            mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks for a personal description. An empty reply, which InputBox also returns on Cancel, or
    ''' an unchanged one does nothing. For folders Description is updated too, so the two stay equal
    ''' and the reset item stays disabled for folders.
    ''' </summary>
    Private Sub UpdateDescriptionforYouOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Click
        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim ThisItem As AitObjects = treAitObjects.SelectedNode.Tag
            Dim strPreviousValue As String = ThisItem.PrivateDescription
            Dim ThisNewDescription As String = ""
            'Use input box here

            TopMost = False         'Cannot show an MsgBox over top of a form with TopMost = true
            ThisNewDescription = InputBox("Enter your own description for this object:", APP_NAME, strPreviousValue)
            SetTopMostWindowProperty()

            If ThisNewDescription <> "" And strPreviousValue <> ThisNewDescription Then
                'Update
                ThisItem.PrivateDescription = ThisNewDescription
                If ThisItem.ObjectType = AitextrasObjectType.ObjectType.Folder Then ThisItem.Description = ThisNewDescription

                treAitObjects.SelectedNode.Text = ThisItem.NodeText
                SaveItemsToStorage()

            End If
        End If
    End Sub

    ''' <summary>
    ''' The check mark is flipped here by hand, then applied to TopMost.
    ''' </summary>
    Private Sub KeepWindowOnTopToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles KeepWindowOnTopToolStripMenuItem.Click
        If KeepWindowOnTopToolStripMenuItem.Checked = True Then
            KeepWindowOnTopToolStripMenuItem.Checked = False
        Else
            KeepWindowOnTopToolStripMenuItem.Checked = True
        End If
        SetTopMostWindowProperty()
    End Sub

    ''' <summary>
    ''' Shows the shared ProgressForm instance and enables its close button.
    ''' </summary>
    Private Sub OpenLogWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenLogWindowToolStripMenuItem.Click
        ProgressForm.Show()
        ProgressForm.btnClose.Enabled = True
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        LaunchHelp(HELP_URL & "aitextrapi-favourites", "")
    End Sub

    ''' <summary>
    ''' Window size and location are not stored here. Favourites need no save here, since each edit
    ''' has already saved them.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        'Hide the window

        My.Settings.DefFavWindowKeepOnTop = KeepWindowOnTopToolStripMenuItem.Checked
        My.Settings.Save()
        Hide()
    End Sub

    ''' <summary>
    ''' Restores the shared Description as the private one. The menu item is disabled when they
    ''' already match.
    ''' </summary>
    Private Sub ResetDescriptionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuItemResetDescriptionToolStripMenuItem.Click
        If treAitObjects.SelectedNode IsNot Nothing Then
            Dim ThisItem As AitObjects = treAitObjects.SelectedNode.Tag
            ThisItem.PrivateDescription = ThisItem.Description
            treAitObjects.SelectedNode.Text = ThisItem.NodeText
            SaveItemsToStorage()
        End If
    End Sub

    ''' <summary>
    ''' Tree shortcuts: Ctrl+Up and Ctrl+Down move, Ctrl+C copies, Delete removes, Enter inserts
    ''' into the topic, and Insert jumps to the entry box.
    ''' </summary>
    Private Sub treAitObjects_KeyDown(sender As Object, e As KeyEventArgs) Handles treAitObjects.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.Down Then
            'Move item down
            MoveItemsInListView(treAitObjects, False)
        ElseIf e.Control AndAlso e.KeyCode = Keys.Up Then
            'Move item up
            MoveItemsInListView(treAitObjects, True)
        ElseIf e.Control AndAlso e.KeyCode = Keys.C Then
            CopyObjectID()
        ElseIf e.KeyCode = Keys.Delete Then
            'Delete
            DeleteItem()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Insert into topic
            InsertObjectIntoTopic()
        ElseIf e.KeyCode = Keys.Insert Then
            txtTopicsToEmbed.Focus()
        End If
    End Sub

    Private Sub btnAddFolder_Click(sender As Object, e As EventArgs) Handles btnAddFolder.Click
        AddFolder("New folder")
    End Sub

    Private Sub treAitObjects_DoubleClick(sender As Object, e As EventArgs) Handles treAitObjects.DoubleClick
        InsertObjectIntoTopic()
    End Sub

    ''' <summary>
    ''' A right click does not select a node by itself, so the clicked node is selected here. The
    ''' context menu and its Opening handler then act on that node.
    ''' </summary>
    Private Sub treAitObjects_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles treAitObjects.NodeMouseClick
        If e.Button = MouseButtons.Right Then
            treAitObjects.SelectedNode = e.Node
        End If
    End Sub

    ''' <summary>
    ''' Exports the in-memory dictionary for all libraries in the same indented JSON as the
    ''' Favourites setting, so the import below can read a file written here. The chosen folder is
    ''' remembered for both dialogs.
    ''' </summary>
    Private Sub ExportFavouritesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportFavouritesToolStripMenuItem.Click
        If My.Settings.DefExportImportFolder <> "" Then ExportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        If ExportFavourites.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Export
            Try
                Dim SavedFavouritesJSON As String = JsonConvert.SerializeObject(FavouritesLibraryData, Formatting.Indented)

                System.IO.File.WriteAllText(ExportFavourites.FileName, SavedFavouritesJSON)

                'Save last path
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(ExportFavourites.FileName)
                My.Settings.Save()

            Catch ex As Exception
                MsgBox("Error exporting favourites. See logs for details.",
                           MsgBoxStyle.OkOnly, APP_NAME)
                WriteLogDebugWithException(1, "Error export favourites favourites. " & ex.Message, ex)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Imported JSON replaces FavouritesLibraryData and the tree through the same load path as
    ''' start-up, so only the current library's entry is shown. Nothing is written to settings here;
    ''' the imported data reaches them on the next SaveItemsToStorage. LoadItemsFromStorage handles
    ''' its own parse errors, so the catch below gets only file and tree failures.
    ''' </summary>
    Private Sub ImportFavouritesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFavouritesToolStripMenuItem.Click
        If My.Settings.DefExportImportFolder <> "" Then ImportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        If ImportFavourites.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                Dim JSONData As String = System.IO.File.ReadAllText(ImportFavourites.FileName)

                LoadItemsFromStorage(ObjectList, JSONData)

                PopulateTreeViewWithObjects(ObjectList)

                'Save last path
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(ImportFavourites.FileName)
                My.Settings.Save()

            Catch ex As Exception
                MsgBox("Error importing favourites. See logs for details.",
                           MsgBoxStyle.OkOnly, APP_NAME)
                WriteLogDebugWithException(1, "Error importing favourites favourites. " & ex.Message, ex)
            End Try

        End If
    End Sub
End Class
