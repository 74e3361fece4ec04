' Shows the user's favourite library objects as a two-level tree of folders and their items, and
' inserts the selected favourite into the topic being edited. Users can add, rename, reorder,
' delete, import and export favourites. The tree is the working copy: nearly every edit ends in
' SaveItemsToStorage, which rebuilds a flat list from the tree and stores it under the current
' library's name in FavouritesLibraryData. It then writes that JSON to the settings, to the
' favourites file and to a rotating backup. Loading runs the other way, from JSON through
' LoadItemsFromStorage into ObjectList and then through PopulateTreeViewWithObjects into the tree.
' A one-second timer reloads the tree whenever the shared Favourites.TreeUpdateCount has moved
' past the value this panel last saw, and Load must run first because it sets LibraryName and the
' services the other methods read.
Imports System.ComponentModel
Imports AuthorIT.Extensibility
Imports AuthorIT.API
Imports Newtonsoft.Json

''' <summary>
''' The public fields below are read by Load, by the reauthenticate tick and by the insert path, so
''' they have to be filled before the Load event runs.
''' </summary>
Public Class FavouritesPanel
    Inherits AuthorIT.Extensibility.ContentPanel
    ''' <summary>
    ''' Load assigns a new Timer to this field; because the field is WithEvents, the Handles clause
    ''' follows the new instance. Tick exists only on the Windows Forms timer, so ticks run on the
    ''' UI thread and never overlap Load or a save.
    ''' </summary>
    Private WithEvents ReauthenticateTimer As New Timer
    ''' <summary>
    ''' Polls for a higher Favourites.TreeUpdateCount; the one-second interval is set in Load.
    ''' </summary>
    Private WithEvents RefreshTreeTimer As New Timer

    Public ProofEvents As AuthorIT.Extensibility.ProofingEventArgs
    Public FormCode As String
    ''' <summary>
    ''' Passed to General.SetLogFile at the start of Load.
    ''' </summary>
    Public _AuthoritEventArgs As AuthorIT.Extensibility.AuthoritEventArgs
    ''' <summary>
    ''' Every service the panel uses is fetched from this context in Load; if it is not set, Load
    ''' ends in its Catch.
    ''' </summary>
    Public _applicationContext As AuthorIT.API.ApplicationContext
    ''' <summary>
    ''' Its token is refreshed on each reauthenticate tick, and it is handed to
    ''' Favourites.InsertFavouriteIntoTopicText.
    ''' </summary>
    Public _authenticationService As AuthorIT.API.Services.Authentication
    ''' <summary>
    ''' Handed, together with _TextEditor, to Favourites.InsertFavouriteIntoTopicText when a
    ''' favourite is inserted.
    ''' </summary>
    Public _proxy As AuthorIT.Extensibility.AitApplicationProxy
    Public _TextEditor As AuthorIT.Extensibility.TopicTextEditor
    Public IsTrial As Boolean  'a trial copy of the plugin is only allowed a small number of objects
    ''' <summary>
    ''' Set in Load from the library service. It is the key that selects this library's list in the
    ''' favourites JSON for load, import, save and both exports.
    ''' </summary>
    Public LibraryName As String

    ''' <summary>
    ''' AddItem compares this with the number of root nodes, not with all items. With 2, a trial
    ''' copy stops adding as soon as two folders sit at the root, however many items they hold.
    ''' </summary>
    Private TRIAL_LIMIT = 2

    'History and data
    Private FAV_JSON_BACKUP_NUMBER = 20
    ''' <summary>
    ''' Backups go in Logs.LogDir, named from this base plus a zero-padded slot number. With
    ''' FAV_JSON_BACKUP_NUMBER at 20 the padding is two digits, giving names ending _01.json to
    ''' _20.json.
    ''' </summary>
    Private FAV_JSON_BACKUP_FILEBASE = "aitextrapi_reuse_backup_"
    ''' <summary>
    ''' Set by ListHasBeenUpdated after tree changes and cleared at the end of SaveItemsToStorage.
    ''' </summary>
    Private ListUpdated As Boolean

    ''' <summary>
    ''' Filled by loading and importing; each save builds the list from the tree and keeps it here.
    ''' </summary>
    Private ObjectList As New List(Of AitObjects)

    ''' <summary>
    ''' Holds the favourites of every library, keyed by library name. A save replaces only the
    ''' current library's entry, so other libraries' lists are written back unchanged.
    ''' </summary>
    Private FavouritesLibraryData As Dictionary(Of String, List(Of AitObjects))

    Private FavoriteData As Dictionary(Of String, List(Of AitObjects))

    ''' <summary>
    ''' Used to fetch object briefs for descriptions; together with the variable service it
    ''' validates the codes the user types.
    ''' </summary>
    Private _objectService As AuthorIT.API.Services.ObjectCommon
    Private _variableService As AuthorIT.API.Services.Variable

    ''' <summary>
    ''' Filled by SetupObjectIcons in Load. Nodes use their ObjectType value as the image index, so
    ''' the icon order has to follow the enum order.
    ''' </summary>
    Dim ObjectIcons As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' Name given to the folder created whenever a list or the tree would otherwise be empty.
    ''' </summary>
    Const DEFAULT_FOLDER_NAME = "My favourites"

    ' =========================
    '       Timer Handling
    Private Sub Timer_Tick_Reauthenticate() Handles ReauthenticateTimer.Tick
        ' Put your Reauthenticate code here.
        Me._authenticationService.RefreshToken()

    End Sub

    ' =======================================
    '        Timer Handling Reloadtree
    Private TreeUpdateLastCount As Integer = 0
    ''' <summary>
    ''' Reloads only when the shared counter is ahead of the value this panel last recorded.
    ''' SaveFavouritesToFile stores the new value right after its own increment, so this panel's own
    ''' saves do not cause a reload. Example: shared count 7, last seen 6 → reload, then record 7.
    ''' </summary>
    Private Sub Timer_Tick_RefreshTree() Handles RefreshTreeTimer.Tick
        If (Favourites.TreeUpdateCount > TreeUpdateLastCount) Then
            Dim FileContents As String = GetFavouritesFromFile()

            ' The ObjectList field is passed ByRef, so LoadItemsFromStorage can replace it with
            ' the list read from the JSON.
            LoadItemsFromStorage(ObjectList, FileContents)
            Me.PopulateTreeViewWithObjects(ObjectList)
            ' Nodes.Clear in the rebuild dropped the old selection; selecting the first root node
            ' gives keyboard commands and AddItem a node to work from.
            If (Me.treAitObjects.Nodes.Count > 0) Then
                Dim Node As TreeNode = Me.treAitObjects.Nodes(0)
                Me.treAitObjects.SelectedNode = Node
            End If
            ' If the reload above throws, this line is not reached and the next tick tries again.
            TreeUpdateLastCount = Favourites.TreeUpdateCount
        End If

    End Sub

    ''' <summary>
    ''' Stops only the token refresh; the tree refresh timer keeps running.
    ''' </summary>
    Public Sub StopReauthenticateTimer()
        ReauthenticateTimer.Stop()
    End Sub


    ''' <summary>
    ''' The order matters. LibraryName and _objectService must exist before LoadItemsFromStorage,
    ''' which picks this library's entry by name and calls RefreshObjectDetails through the object
    ''' service.
    ''' </summary>
    Private Sub FavouritesPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            General.SetLogFile("aitextrapi_reuse", Me._AuthoritEventArgs)

            ' Assigning a new instance to the WithEvents field moves the Tick handler onto it.
            ReauthenticateTimer = New Timer
            ' Refreshes the authentication token at the rate set in sysvars.
            ReauthenticateTimer.Interval = sysvars.RefreshTokenRateInMilliSeconds
            ReauthenticateTimer.Start()

            RefreshTreeTimer = New Timer
            ' Each tick is only an integer comparison unless the update counter has moved.
            RefreshTreeTimer.Interval = 1000
            RefreshTreeTimer.Start()


            Dim LibraryInformation As AuthorIT.API.Dto.LibraryInformation
            ' The favourites JSON is keyed by library name, so the name must be known before
            ' anything is loaded.
            LibraryInformation = Me._applicationContext.GetServiceInstance(Of AuthorIT.API.Services.Library).GetInformation
            Logs.WriteLogDebug(1, "Library Name: " & LibraryInformation.Name)
            LibraryName = LibraryInformation.Name


            Dim aitObjectType As New AitextrasObjectType
            ' Loads the icons into ObjectIcons before any node is created.
            aitObjectType.SetupObjectIcons(Me.ObjectIcons)


            ' Both services are used later to look up descriptions and to validate typed codes.
            Me._objectService = Me._applicationContext.GetServiceInstance(Of AuthorIT.API.Services.ObjectCommon)
            Me._variableService = Me._applicationContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)


            With Me.treAitObjects
                ' A click anywhere on a row selects that node.
                .FullRowSelect = True
                .ImageList = Me.ObjectIcons
            End With

            ' Reads from the favourites file when it exists, otherwise from the copy kept in the
            ' settings.
            Dim FileContents As String = GetFavouritesFromFile()

            Me.LoadItemsFromStorage(Me.ObjectList, FileContents)
            Me.PopulateTreeViewWithObjects(Me.ObjectList)
            ' Gives AddItem and the keyboard commands a selected node from the start.
            If (Me.treAitObjects.Nodes.Count > 0) Then
                Dim Node As TreeNode = Me.treAitObjects.Nodes(0)
                Me.treAitObjects.SelectedNode = Node
            End If

        Catch ex As Exception
            ' Any failure above lands here. The user sees both the message and the stack trace,
            ' and the panel stays open with whatever was set up so far.
            MsgBox("Error loading window: " & ex.Message)
            MsgBox("Error loading window: " & ex.StackTrace)
            Logs.WriteLogDebugWithException(1, "Error loading window: " & ex.Message, ex)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '	GetFavourites
    '
    '	Purpose: Loads the favourites from the favourites file or the application settings
    Private Function GetFavouritesFromFile() As String

        Dim JSONData As String
        Dim JSONFile As String
        ' SaveFavouritesToFile resolves the same path, so reads and writes always target one file.
        JSONFile = Favourites.GetJSONFullFileName

        ' The file takes precedence. Without it, the JSON that LoadItemsFromStorage and
        ' SaveItemsToStorage keep in My.Settings.Favourites is used, which covers the case where
        ' no favourites file exists yet.
        If System.IO.File.Exists(JSONFile) Then
            Logs.WriteLogDebug(1, "Loading favourites from: " & JSONFile)
            JSONData = System.IO.File.ReadAllText(JSONFile)
        Else
            Logs.WriteLogDebug(1, "Loading favourites application settings")
            JSONData = My.Settings.Favourites
        End If

        GetFavouritesFromFile = JSONData

    End Function


    '-------------------------------------------------------------------------------
    '	SaveFavouritesToFile
    '
    '	Purpose: Saves the favourites to the favourites file
    Private Sub SaveFavouritesToFile(JSONData)
        Dim JSONFile As String
        JSONFile = Favourites.GetJSONFullFileName

        ' An existing file is overwritten silently; only the first write to a new path tells the
        ' user where the file went.
        If System.IO.File.Exists(JSONFile) Then
            Try
                Logs.WriteLogDebug(1, "Saving favorites file: " & JSONFile)
                System.IO.File.WriteAllText(JSONFile, JSONData)
            Catch ex As Exception
                Logs.WriteLogDebugWithException(1, "Error writing JSON file. " & ex.Message, ex)
                MsgBox("Could not save Favourites file. See log for details. ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            End Try
        Else  'Set it to the default directory
            ' The folder is created first because File.WriteAllText does not create missing
            ' directories. If creating it fails, the write below still runs and reports its own
            ' error.
            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(JSONFile)) = False Then
                Try
                    Logs.WriteLogDebug(1, "Creating storage folder: " & System.IO.Path.GetDirectoryName(JSONFile))
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(JSONFile))
                Catch ex As Exception
                    Logs.WriteLogDebugWithException(1, "Error creating storage folder. " & ex.Message, ex)
                    MsgBox("Could not save Favourites file. See log for details. ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, sysvars.APP_NAME)
                End Try
            End If
            Try
                Logs.WriteLogDebug(1, "Saving favorites file: " & JSONFile)
                ' After a successful first write, the user is told the file's path and how to
                ' relocate it.
                System.IO.File.WriteAllText(JSONFile, JSONData)
                ' Show a message to say that a default backup file has been created
                MsgBox("Your Favourites have been saved to the following file: " & Environment.NewLine & JSONFile & Environment.NewLine & Environment.NewLine & "You can can move or rename this file (using Windows File Explorer) and update its location by selecting File > Preferences... from the Favourites window.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Catch ex As Exception
                Logs.WriteLogDebugWithException(1, "Error writing JSON file. " & ex.Message, ex)
                MsgBox("Could not save Favourites file. See log for details. ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            End Try

        End If

        ' Increment update count so we can reload from file if necessary
        Favourites.TreeUpdateCount = Favourites.TreeUpdateCount + 1

        ' Update count so the detecting the flag does not refresh again for this user
        TreeUpdateLastCount = Favourites.TreeUpdateCount


    End Sub

    '-------------------------------------------------------------------------------
    '	RefreshObjectDetails
    '
    '	Purpose: Refreshes the details for an object list from the library
    Private Sub RefreshObjectDetails(ByRef ThisObjectList As List(Of AitObjects))
        ' Variables and folders have no library object to look up, so only other types are
        ' refreshed. A private description still equal to the stored library description counts as
        ' never customised and follows the new one; a custom one is kept. Example: Description and
        ' PrivateDescription both "Intro", library now says "Introduction" → both become
        ' "Introduction"; with PrivateDescription "My intro", only Description changes.
        For Each AitObject As AitObjects In ThisObjectList
            If AitObject.ObjectType <> AitextrasObjectType.ObjectType.Variable And AitObject.ObjectType <> AitextrasObjectType.ObjectType.Folder Then
                ' A failed lookup leaves that item's descriptions as stored, and the loop moves on
                ' to the next item.
                Try
                    Dim ObjectDetail As AuthorIT.API.Dto.ObjectBrief
                    ObjectDetail = Me._objectService.GetObjectBrief(AitObject.ObjectID)
                    If AitObject.PrivateDescription = AitObject.Description Then
                        AitObject.PrivateDescription = ObjectDetail.Description
                    End If
                    AitObject.Description = ObjectDetail.Description
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '	LoadItemsFromStorage
    '
    '	Purpose: High level call for loading from storage
    Private Sub LoadItemsFromStorage(ByRef ObjectList As List(Of AitObjects), ByVal JSONData As String)
        ' ObjectList is ByRef, so the list built here becomes the caller's list;
        ' FavouritesLibraryData is replaced as well, making it the base for later saves.
        Logs.WriteLogDebug(1, "Loading favourites " & Logs.DEBUG_LEVEL)
        Logs.WriteLogDebug(2, "JSONData: " & JSONData)
        Dim Data As Dictionary(Of String, List(Of AitObjects))
        Try
            ' Save the data to the settings
            My.Settings.Favourites = JSONData
            ' The raw JSON goes into the settings before it is parsed, so the settings mirror
            ' whatever was last loaded, even text that then fails to parse.
            My.Settings.Save()

            ' Parsed before the blank check; the result is used only in the non-blank branch.
            Data = JsonConvert.DeserializeObject(Of Dictionary(Of String, List(Of AitObjects)))(JSONData)

            ' Starts from a fresh list, so nothing from a previous load survives.
            ObjectList = New List(Of AitObjects)
            ' Blank JSON means no favourites at all. An empty dictionary is set up so
            ' SaveItemsToStorage has somewhere to add this library, and the list gets the default
            ' folder.
            If JSONData.Trim = "" Then
                FavouritesLibraryData = New Dictionary(Of String, List(Of AitObjects))
                Logs.WriteLogDebug(1, "Adding default folder: ")
                ObjectList.Add(Me.GetDefaultFolder)
            Else
                Logs.WriteLogDebug(2, "Data: " & JSONData)
                Me.FavouritesLibraryData = Data
                If Me.FavouritesLibraryData.Count > 0 Then
                    If Me.FavouritesLibraryData.ContainsKey(LibraryName) Then
                        ' ObjectList becomes the very list held in the dictionary, so an item
                        ' added to it below is in FavouritesLibraryData as well.
                        ObjectList = Me.FavouritesLibraryData(LibraryName)
                        ' If the description is the same as primary description, let's attempt to update to the reflect the library name
                        Me.RefreshObjectDetails(ObjectList)
                    Else
                        ' The dictionary keeps the other libraries' lists; this library gets the
                        ' default folder below, and its key is added on the next save.
                        Logs.WriteLogDebug(1, "No favourites for this library: " & LibraryName)
                    End If
                End If
            End If
            ' Covers JSON with no entry for this library, an empty object such as {}, and an empty
            ' list under this library's key.
            If ObjectList.Count < 1 Then
                Logs.WriteLogDebug(1, "No objects. Adding default folder: ")
                ObjectList.Add(Me.GetDefaultFolder)
            End If

        Catch ex As Exception
            ' A parse failure happens before ObjectList is replaced, so the caller keeps its
            ' previous list and FavouritesLibraryData is unchanged.
            MsgBox("Error loading favourites. ", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Logs.WriteLogDebugWithException(1, "Error loading favourites. " & ex.Message, ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '	ImportItemsFromJSON
    '
    '	Purpose: High level call for loading from storage
    Private Sub ImportItemsFromJSON(ByRef ObjectList As List(Of AitObjects), ByVal JSONData As String, ByVal AppendItems As Boolean)
        ' Unlike LoadItemsFromStorage, this leaves the settings and FavouritesLibraryData alone.
        ' Its callers rebuild the tree and save, and that save writes the imported items into the
        ' data and the files.
        Logs.WriteLogDebug(1, "Loading favourites")
        Logs.WriteLogDebug(3, "JSONData: " & JSONData)
        Dim Data As Dictionary(Of String, List(Of AitObjects))
        Dim NewObjectList As List(Of AitObjects)
        Try
            ' Blank input leaves the list as it was.
            If JSONData.Trim = "" Then
                Exit Sub
            End If

            ' Invalid JSON throws here, before the list is touched, and ends in the Catch below.
            Data = JsonConvert.DeserializeObject(Of Dictionary(Of String, List(Of AitObjects)))(JSONData)
            Logs.WriteLogDebug(2, "Data: " & JSONData)
            If Data.Count > 0 Then
                If Data.ContainsKey(LibraryName) Then
                    NewObjectList = Data(LibraryName)
                    If AppendItems Then
                        ' Need to iterate through folder IDs and work out the last ID
                        Dim MaxID As Integer = 0
                        ' Imported folder IDs can clash with existing ones, so each is shifted
                        ' past the current highest folder ID. Example: existing folders 1 and 3
                        ' give an offset of 4; imported folder 1 becomes 5, and its items, which
                        ' had FolderID 1, also point to 5.
                        For Each AitObject As AitObjects In ObjectList
                            If AitObject.ObjectType = AitextrasObjectType.ObjectType.Folder And AitObject.ObjectID > MaxID Then
                                MaxID = AitObject.ObjectID
                            End If
                        Next
                        ' Then add one to the Id
                        MaxID = MaxID + 1
                        ' Then increment all the new folders by this one.
                        For Each AitObject As AitObjects In NewObjectList
                            ' FolderID is shifted on every item so children follow their folder.
                            ' ObjectID is shifted only on folders, because for other types it is
                            ' the library object's ID passed to GetObjectBrief.
                            AitObject.FolderID = AitObject.FolderID + MaxID
                            If AitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                                AitObject.ObjectID = AitObject.ObjectID + MaxID
                            End If
                            ' Added after the existing items, so imported folders appear at the
                            ' bottom of the tree.
                            ObjectList.Add(AitObject)
                        Next
                    Else
                        ' Replace mode takes the file's list as it is, IDs included.
                        ObjectList = NewObjectList
                    End If

                    ' If the description is the same as primary description, let's attempt to update to the reflect the library name
                    Me.RefreshObjectDetails(ObjectList)
                Else
                    ' The OkCancel result is not read; either button leaves the list as it was.
                    MsgBox("There are no favourites in this file for the " & LibraryName & " library.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, sysvars.APP_NAME)
                    Logs.WriteLogDebug(1, "No favourites for this library: " & LibraryName)
                End If
            End If
            ' An import that leaves nothing still gives the tree its default folder.
            If ObjectList.Count < 1 Then
                Logs.WriteLogDebug(1, "No objects. Adding default folder: ")
                ObjectList.Add(Me.GetDefaultFolder)
            End If

        Catch ex As Exception
            ' Errors are shown to the user and also written to the log.
            MsgBox("Error loading favourites. ", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Logs.WriteLogDebugWithException(1, "Error loading favourites. " & ex.Message, ex)
        End Try
    End Sub


    '-------------------------------------------------------------------------------
    '	SaveItemsToStorage
    '
    '	Purpose: High level call for saving to storage for our favourites
    Private Sub SaveItemsToStorage()
        ' Builds the saved list from the tree itself rather than from ObjectList, so what is
        ' stored is the node order, folder membership and expanded state shown on screen. The tree
        ' is read two levels deep, folders at the root and items beneath them, which is the only
        ' shape the add, move and populate methods ever build.
        Dim ThisAitObject As AitObjects
        Dim ThisAitSubObject As AitObjects
        Dim ThisNode As TreeNode
        Dim ThisSubNode As TreeNode
        Dim ObjectList As New List(Of AitObjects)
        Logs.WriteLogDebug(1, "Saving favourites")
        Try
            ' Each folder is written before its own items. PopulateTreeViewWithObjects relies on
            ' that order to find the folder when it reaches an item.
            For Each ThisNode In Me.treAitObjects.Nodes
                ThisAitObject = ThisNode.Tag
                ' The expanded state is stored on the folder so the next load can restore it.
                ThisAitObject.FolderOpen = ThisNode.IsExpanded
                Logs.WriteLogDebug(5, "Saving item..." & ThisAitObject.Description)
                ObjectList.Add(ThisAitObject)
                For Each ThisSubNode In ThisNode.Nodes
                    ThisAitSubObject = ThisSubNode.Tag
                    ' An item's FolderID is reset from the folder it now sits under. This is what
                    ' makes moves between folders, and the provisional ID set in AddItem, take
                    ' effect.
                    ThisAitSubObject.FolderID = ThisAitObject.ObjectID
                    Logs.WriteLogDebug(5, "Saving sub item..." & ThisAitSubObject.Description)
                    ObjectList.Add(ThisAitSubObject)
                Next

            Next
            Dim DataItems As String
            ' Only this library's entry is replaced; other libraries' lists are serialized again
            ' unchanged.
            If Me.FavouritesLibraryData.ContainsKey(LibraryName) Then
                Me.FavouritesLibraryData(LibraryName) = ObjectList
            Else
                Me.FavouritesLibraryData.Add(LibraryName, ObjectList)
            End If
            ' The field now holds the list just built, which mirrors the tree; the single-folder
            ' export reads it.
            Me.ObjectList = ObjectList

            ' Indented output keeps the stored JSON readable when the favourites file is opened by
            ' hand.
            DataItems = JsonConvert.SerializeObject(Me.FavouritesLibraryData, Formatting.Indented)

            ' Save the data to the settings
            My.Settings.Favourites = DataItems
            ' The settings copy is what GetFavouritesFromFile falls back to when the favourites
            ' file is absent.
            My.Settings.Save()

            ' Write out a backup of the favourites
            Dim JSONBackupFileName As String = Logs.LogDir & "\" & FAV_JSON_BACKUP_FILEBASE
            Dim OldestFileName As String = ""
            Dim JSONFileName As String = ""
            Dim JSONFileDate As Date = Now
            Dim OverrideFileName As String = ""
            Dim LooknewFileName As Boolean = True
            ' Picks the backup slot: the first missing file among slots 1 to 20 or, when all
            ' exist, the one with the oldest write time. Example: _01 to _05 exist and _06 does
            ' not → _06 is written. All twenty exist and _07 is the oldest → _07 is overwritten.
            For i As Integer = 1 To FAV_JSON_BACKUP_NUMBER
                ' The padding width is the digit count of FAV_JSON_BACKUP_NUMBER, so 20 gives two
                ' zeros and slot 6 is formatted as 06.
                JSONFileName = JSONBackupFileName & Format(i, StrDup(Len(FAV_JSON_BACKUP_NUMBER.ToString), "0")) & ".json"
                If System.IO.File.Exists(JSONFileName) Then
                    ' JSONFileDate starts at Now, so any file last written before now can become
                    ' the oldest candidate.
                    If System.IO.File.GetLastWriteTime(JSONFileName) < JSONFileDate Then
                        JSONFileDate = System.IO.File.GetLastWriteTime(JSONFileName)
                        OverrideFileName = JSONFileName
                    End If
                Else
                    ' Not enough files yet
                    LooknewFileName = False
                    Exit For
                End If
            Next
            ' If every slot exists but none was written before Now, OverrideFileName stays empty
            ' and JSONFileName still names the last slot.
            If LooknewFileName And OverrideFileName <> "" Then
                JSONFileName = OverrideFileName
                Logs.WriteLog("Oldest Backup file: " & System.IO.File.GetLastWriteTime(JSONFileName))
                Logs.WriteLog("Oldest Backup file: " & JSONFileName)
            End If
            Logs.WriteLog("Backup file: " & JSONFileName)
            Try
                ' The favourites file is written before the backup. SaveFavouritesToFile reports
                ' its own write errors, so a failed favourites write does not stop the backup.
                SaveFavouritesToFile(DataItems)
                System.IO.File.WriteAllText(JSONFileName, DataItems)
            Catch ex As Exception
                Logs.WriteLogDebugWithException(1, "Error backing up favourites. " & ex.Message, ex)
            End Try
            ' Cleared even if a write above failed, since those failures are caught inside.
            ListUpdated = False

            Logs.WriteLogDebug(2, "Data: " & DataItems)
        Catch ex As Exception
            ' Reached when building or serializing the list fails, for example when a node's Tag
            ' is not an AitObjects.
            MsgBox("Error saving favourites. ", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Logs.WriteLogDebugWithException(1, "Error saving favourites. " & ex.Message, ex)
        End Try
    End Sub


    '-------------------------------------------------------------------------------
    '	PopulateTreeViewWithObjects
    '
    '	Purpose: Populates the tree with the objects in the favourites
    Private Sub PopulateTreeViewWithObjects(ByRef ObjectList As List(Of AitObjects))
        ' Rebuilds the tree from a flat list, in list order. Folders become root nodes. Every
        ' other item is attached under each root folder already added whose ObjectID equals its
        ' FolderID. An item listed before its folder, or pointing to no folder, gets no node and
        ' is left out of the next save.
        Dim ThisAitObject As AitObjects
        Dim ThisTreeNode As TreeNode
        Me.treAitObjects.Nodes.Clear()
        For Each ThisAitObject In ObjectList
            ThisTreeNode = New TreeNode
            With ThisTreeNode
                ' The ObjectType value doubles as the icon index in ObjectIcons.
                .ImageIndex = ThisAitObject.ObjectType
                .SelectedImageIndex = ThisAitObject.ObjectType
                .Tag = ThisAitObject
                .Text = ThisAitObject.NodeText
            End With
            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                Me.treAitObjects.Nodes.Add(ThisTreeNode)
            Else
                For Each FolderNode As TreeNode In Me.treAitObjects.Nodes
                    If CType(FolderNode.Tag, AitObjects).ObjectID = ThisAitObject.FolderID Then
                        FolderNode.Nodes.Add(ThisTreeNode)
                    End If
                Next
            End If
        Next
        ' Then expand or collapse each folder as it was saved
        For Each ThisNode As TreeNode In Me.treAitObjects.Nodes
            ' FolderOpen carries the IsExpanded value that SaveItemsToStorage stored.
            If CType(ThisNode.Tag, AitObjects).FolderOpen Then
                ThisNode.Expand()
            Else
                ThisNode.Collapse()
            End If
        Next
        ' Marks the list as changed; the next save clears the flag.
        Me.ListHasBeenUpdated()
    End Sub

    '-------------------------------------------------------------------------------
    '	AddItem
    '
    '	Purpose: High level call for adding a Favourite to a list
    Private Sub AddItem()
        ' Turns the comma-separated codes in the text box into favourites under the selected
        ' folder. Codes that fail validation are left in the box for the user to correct, and the
        ' result is saved.
        Dim ExtractedObjects As New List(Of AitObjects)
        Dim ThisAitObject As AitObjects
        Dim InvalidObject As String
        Dim InvalidObjects As New List(Of String)

        ' Starts at 1, the default folder's ID, but every path that gets past the checks below
        ' overwrites it.
        Dim PreviousFolderID As Integer = 1

        ' Check if the trial is exceeded. If so, do not allow any more objects to be added.
        If Me.IsTrial And Me.treAitObjects.Nodes.Count > (TRIAL_LIMIT - 1) Then
            ' Nodes.Count counts root nodes only. With TRIAL_LIMIT 2 the check fires once two or
            ' more folders exist.
            MsgBox("Trial Limit of " & TRIAL_LIMIT & " objects exceeded. Cannot add any more objects.", MsgBoxStyle.Exclamation, "Plugin Error")
            Exit Sub
        End If
        ' Items need a root node to hang under, so an empty tree is refused.
        If Me.treAitObjects.Nodes.Count = 0 Then
            MsgBox("You must create at least one folder before adding a favourite.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Exit Sub
        End If
        'only single selections are allowed
        If Me.treAitObjects.SelectedNode Is Nothing Then
            ' PreviousFolderID is only provisional, as SaveItemsToStorage resets every item's
            ' FolderID from the folder node it ends up under.
            PreviousFolderID = CType(Me.treAitObjects.TopNode.Tag, AitObjects).ObjectID
        Else
            ' With an item selected, this is the item's own ObjectID rather than its folder's;
            ' SaveItemsToStorage corrects it as noted above.
            PreviousFolderID = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects).ObjectID
        End If

        ' The helper fills InvalidObjects with the codes it rejects and returns the valid ones as
        ' objects.
        ExtractedObjects = ExtractValidObjectsCodesFromCommaSeparatdString(Me.txtTopicsToEmbed.Text, False, InvalidObjects)
        For Each ThisAitObject In ExtractedObjects

            ThisAitObject.FolderID = PreviousFolderID
            Logs.WriteLogDebug(1, "Inserting in folder: " & ThisAitObject.FolderID)
            ' AddItemToTree selects each new node, so the next code lands right after it and items
            ' keep the order typed. Example: with a folder selected and codes A,B typed, A is
            ' appended as the folder's last child, then B is inserted just below A.
            AddItemToTree(ThisAitObject)
        Next
        Me.txtTopicsToEmbed.Text = ""
        ' Refills the box with only the rejected codes, comma-joined, so the valid ones are not
        ' added twice.
        For Each InvalidObject In InvalidObjects
            If Me.txtTopicsToEmbed.Text = "" Then
                Me.txtTopicsToEmbed.Text = InvalidObject
            Else
                Me.txtTopicsToEmbed.Text = Me.txtTopicsToEmbed.Text & "," & InvalidObject
            End If
        Next
        ' Persists the new items, and SaveItemsToStorage sets their real FolderID from the nodes
        ' they landed under.
        SaveItemsToStorage()
        Me.txtTopicsToEmbed.Focus()
        ' Selecting the leftover text lets the user type over it or press Enter again.
        Me.txtTopicsToEmbed.SelectAll()
    End Sub

    ' Updated to handle insertion of a folder at the same level as a topic object


    '-------------------------------------------------------------------------------
    '	AddItemToTree
    '
    '	Purpose: Add item to the tree view
    Private Sub AddItemToTree(ByRef ThisAitObject As AitObjects)
        ' The new node always lands at item level. Under a root node it is appended as that node's
        ' last child; under an item it is inserted just below that item in the same folder.
        Dim ThisTreeNode As New TreeNode

        With ThisTreeNode
            .ImageIndex = ThisAitObject.ObjectType
            .SelectedImageIndex = ThisAitObject.ObjectType
            .Tag = ThisAitObject
            .Text = ThisAitObject.NodeText
        End With
        Dim ConnectedToNode As TreeNode
        If Me.treAitObjects.SelectedNode Is Nothing Then
            ' Not ideal, but assume we want to connect to last node
            ConnectedToNode = Me.treAitObjects.Nodes(Me.treAitObjects.Nodes.Count - 1)
        Else
            ConnectedToNode = Me.treAitObjects.SelectedNode
        End If

        If ConnectedToNode.Parent Is Nothing Then
            ConnectedToNode.Nodes.Add(ThisTreeNode)
        Else
            ConnectedToNode.Parent.Nodes.Insert(ConnectedToNode.Index + 1, ThisTreeNode)

        End If
        ' AddItem relies on this selection to chain several insertions in order.
        Me.treAitObjects.SelectedNode = ThisTreeNode
    End Sub

    '-------------------------------------------------------------------------------
    '	AddFolder
    '
    '	Purpose: High level call for adding a folder to the list of Favourites
    Private Sub AddFolder(ByVal FolderName As String)
        Dim ThisTreeNode As TreeNode
        Dim LastID As Integer = 0
        Dim CurrentAitObject As AitObjects
        ' Need to get the last unique ID in the list.

        For Each CurrentNode In Me.treAitObjects.Nodes
            CurrentAitObject = CurrentNode.Tag
            If CurrentAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                Logs.WriteLogDebug(3, "    " & CurrentAitObject.ObjectID)
                If CurrentAitObject.ObjectID >= LastID Then
                    LastID = CurrentAitObject.ObjectID
                End If
            End If
        Next

        ' Add one to the last ID.
        LastID = LastID + 1

        Dim ThisAitObject As New AitObjects
        ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder
        ThisAitObject.Description = FolderName
        ThisAitObject.PrivateDescription = FolderName
        ThisAitObject.ObjectID = LastID

        ThisTreeNode = New TreeNode
        With ThisTreeNode
            .Tag = ThisAitObject
            .Text = ThisAitObject.NodeText
        End With

        ' With a folder or an item selected, the new folder goes right after that folder (an
        ' item's parent is used); with nothing selected, it goes last.
        If Me.treAitObjects.SelectedNode Is Nothing Then
            Me.treAitObjects.Nodes.Add(ThisTreeNode)
        Else
            Dim PreviousNode As TreeNode = Me.treAitObjects.SelectedNode
            If Not PreviousNode.Parent Is Nothing Then
                PreviousNode = PreviousNode.Parent
            End If
            Me.treAitObjects.Nodes.Insert(PreviousNode.Index + 1, ThisTreeNode)
        End If
        Me.treAitObjects.SelectedNode = ThisTreeNode
        Me.treAitObjects.Focus()
        ' Opens the rename prompt straight away for the new, selected folder. That prompt saves
        ' only when a different name is entered, so the save below covers the unchanged case.
        UpdateDescriptionforYouOnly()
        SaveItemsToStorage()
    End Sub

    '-------------------------------------------------------------------------------
    '	DeleteItem
    '
    '	Purpose: Remove object from tree
    Public Sub DeleteItem()
        Dim NewSelectedNode, ThisNode As TreeNode
        ' Flagged first, so the flag is set even when nothing ends up deleted.
        Me.ListHasBeenUpdated()

        Try
            ThisNode = Me.treAitObjects.SelectedNode
            If ThisNode Is Nothing Then
                Exit Sub
            End If
            Logs.WriteLogDebug(2, "Attempting to delete folder: " & Me.treAitObjects.SelectedNode.Text)
            'If the selected node has children, make sure the user wants to delete the node
            If Me.treAitObjects.SelectedNode.Nodes.Count > 0 Then
                If MsgBox("The folder is not empty. Do you want to delete the folder and its conents?", MsgBoxStyle.YesNo, sysvars.APP_NAME) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            Logs.WriteLogDebug(1, "Deleting: " & Me.treAitObjects.SelectedNode.Text)
            NewSelectedNode = Nothing
            If Not Me.treAitObjects.Nodes Is Nothing Then
                ' The previous sibling is remembered before removal. When the first node of a
                ' level is removed, there is none, and the TreeView decides the new selection.
                NewSelectedNode = Me.treAitObjects.SelectedNode.PrevNode
            End If
            Me.treAitObjects.SelectedNode.Remove()
            If Not NewSelectedNode Is Nothing Then
                Me.treAitObjects.SelectedNode = NewSelectedNode
            End If
            ' If all the items have been removed, then add the default folder
            If Me.treAitObjects.Nodes.Count < 1 Then
                Logs.WriteLogDebug(2, "Adding default folder")
                ' Deleting the last folder recreates the default folder; through AddFolder this
                ' also opens the rename prompt and saves.
                AddFolder(DEFAULT_FOLDER_NAME)
            End If
            ' Persists the deletion, since SaveItemsToStorage rebuilds the stored list from the
            ' nodes that remain.
            SaveItemsToStorage()
            Me.treAitObjects.Focus()
        Catch ex As Exception
            ' Errors are only logged; the tree may already have changed without being saved.
            Logs.WriteLogDebugWithException(1, "DeleteItem has thrown an exception: " & ex.Message, ex)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '	MoveItemsInListView
    '
    '	Purpose: High level call to manage the process of moving items up and down
    '			 in the Selected Items List View
    Private Sub MoveItemsInListView(ByRef treTreeView As TreeView, ByVal blnMoveUp As Boolean)
        ' Moves by removing the node and reinserting it one place up or down among its siblings. A
        ' folder stops at the top or bottom of the root. An item at the edge of its folder crosses
        ' into the neighbouring folder instead: moving up puts it at the end of the folder above,
        ' moving down at the start of the folder below. Example: moving up the first item of the
        ' second folder makes it the last item of the first folder.
        Try
            Logs.WriteLogDebug(3, "Moving up?: " & blnMoveUp)
            If Not treTreeView.SelectedNode Is Nothing Then
                Dim MovingNode As TreeNode = treTreeView.SelectedNode
                If treTreeView.SelectedNode.Parent Is Nothing Then
                    ' Moving a folder
                    Logs.WriteLogDebug(3, "Moving a folder (top level item)")

                    ' The index is read before Remove, which is why reinserting at one less or one
                    ' more lands exactly one place away.
                    Dim ThisNodePosition As Integer = treTreeView.SelectedNode.Index
                    Dim ExtremePosition As Integer = treTreeView.Nodes.Count - 1
                    If blnMoveUp Then
                        ExtremePosition = 0
                    End If
                    ' At an edge the method returns without saving.
                    If ThisNodePosition = ExtremePosition Then
                        ' Already at extreme, do not move
                        Logs.WriteLogDebug(3, "Already at extreme - not moving")
                        Exit Sub
                    End If
                    treTreeView.SelectedNode.Remove()
                    If blnMoveUp Then
                        treTreeView.Nodes.Insert(ThisNodePosition - 1, MovingNode)
                    Else
                        treTreeView.Nodes.Insert(ThisNodePosition + 1, MovingNode)
                    End If

                    Logs.WriteLogDebug(3, "Finished moving folder")
                    ListHasBeenUpdated()
                    treTreeView.SelectedNode = MovingNode
                Else
                    ' Moving a folder object

                    Logs.WriteLogDebug(3, "Moving an object (lower level item)")
                    Dim ThisParent As TreeNode = treTreeView.SelectedNode.Parent
                    Dim ThisNodePosition As Integer = treTreeView.SelectedNode.Index
                    Dim ExtremePosition As Integer = ThisParent.Nodes.Count - 1

                    If blnMoveUp Then
                        ExtremePosition = 0
                    End If
                    If ThisNodePosition = ExtremePosition Then
                        ' We need to move a folder
                        Logs.WriteLogDebug(3, "Moving to another folder")
                        If blnMoveUp Then
                            ' A first folder has no folder above, so its first item cannot move
                            ' up; the method returns without saving.
                            If treTreeView.SelectedNode.Parent.PrevNode Is Nothing Then
                                Logs.WriteLogDebug(3, "There is not previous folder to move the object to")
                                Exit Sub
                            End If
                            ThisParent = treTreeView.SelectedNode.Parent.PrevNode
                            treTreeView.SelectedNode.Remove()
                            ' Its FolderID is not touched here; SaveItemsToStorage sets it from
                            ' the new parent.
                            ThisParent.Nodes.Insert(ThisParent.Nodes.Count, MovingNode)
                        Else
                            If treTreeView.SelectedNode.Parent.NextNode Is Nothing Then
                                Logs.WriteLogDebug(3, "There is not next folder to move the object to")
                                Exit Sub
                            End If
                            ThisParent = treTreeView.SelectedNode.Parent.NextNode
                            treTreeView.SelectedNode.Remove()
                            ThisParent.Nodes.Insert(0, MovingNode)
                        End If

                    Else
                        treTreeView.SelectedNode.Remove()
                        If blnMoveUp Then
                            ThisParent.Nodes.Insert(ThisNodePosition - 1, MovingNode)
                        Else
                            ThisParent.Nodes.Insert(ThisNodePosition + 1, MovingNode)

                        End If
                        Logs.WriteLogDebug(3, "Finished updating")
                        ListHasBeenUpdated()
                        treTreeView.SelectedNode = MovingNode
                    End If
                    Logs.WriteLogDebug(3, "Finished moving object")
                    ListHasBeenUpdated()
                    treTreeView.SelectedNode = MovingNode


                End If
            End If
            ' Runs after every completed move; the early exits above skip the save.
            SaveItemsToStorage()
            treTreeView.Focus()
        Catch ex As Exception
            ' Failures are logged only, at level 3, and are not shown to the user.
            Logs.WriteLogDebug(3, "MoveItemsInListView() has thrown an exception: " & ex.Message)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '	InsertFavouriteIntoTopicText
    '
    '	Purpose: Inserts the selected Favourite into the topic at the point of the cursor
    Public Sub InsertFavouriteIntoTopicText(ByVal OverrideAction As String)
        ' Folders cannot be inserted. A non-empty OverrideAction is written onto the stored object
        ' itself, so the choice made from the menu stays with the favourite and is persisted by
        ' the next save.
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            Dim SelectedNode As TreeNode = Me.treAitObjects.SelectedNode
            Dim ThisAitObject As AitObjects = CType(SelectedNode.Tag, AitObjects)
            If ThisAitObject.ObjectType <> AitextrasObjectType.ObjectType.Folder Then
                ' Override the action if necessary
                If Not OverrideAction = "" Then
                    ThisAitObject.Action = OverrideAction
                End If
                ' Add to topic
                Logs.WriteLogDebug(2, "calling..")
                ' Delegates to the shared Favourites routine with this panel's context, services,
                ' editor and proxy.
                Favourites.InsertFavouriteIntoTopicText(_applicationContext, _authenticationService, _TextEditor, ThisAitObject, False, _proxy)
            End If
        Else
            Logs.WriteLogDebug(1, "No item selected.")
        End If
    End Sub

    Private Sub CopyObjectID()
        ' Variables copy their Description, other objects their ObjectID as text, and folders copy
        ' nothing.
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            Dim SelectedNode As TreeNode = Me.treAitObjects.SelectedNode
            Dim ThisAitObject As AitObjects = CType(SelectedNode.Tag, AitObjects)
            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Variable Then
                My.Computer.Clipboard.SetText(ThisAitObject.Description)
            Else
                If ThisAitObject.ObjectType <> AitextrasObjectType.ObjectType.Folder Then
                    My.Computer.Clipboard.SetText(ThisAitObject.ObjectID)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A list that needs this folder holds nothing else, so ID 1 cannot clash with another folder.
    ''' </summary>
    Private Function GetDefaultFolder() As AitObjects
        Dim DefaultAitObject As New AitObjects
        DefaultAitObject.ObjectID = 1 'First node
        DefaultAitObject.Description = DEFAULT_FOLDER_NAME
        DefaultAitObject.PrivateDescription = DEFAULT_FOLDER_NAME
        DefaultAitObject.Action = ""
        DefaultAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder
        Return DefaultAitObject
    End Function

    ''' <summary>
    ''' Only topics have an action to toggle. Any value other than "Embed", including an empty one,
    ''' becomes "Embed". The label is rebuilt from NodeText, and the change is saved.
    ''' </summary>
    Private Sub ToggleEmbedInsertAsTextToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Click
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            Dim ThisAitObject As AitObjects = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects)
            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Topic Then
                If ThisAitObject.Action = "Embed" Then
                    ThisAitObject.Action = "Paste"
                Else
                    ThisAitObject.Action = "Embed"

                End If
                Me.treAitObjects.SelectedNode.Text = ThisAitObject.NodeText
                SaveItemsToStorage()
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '	ListHasBeenUpdated
    '
    '	Purpose: Flags that the list has been updated
    Private Sub ListHasBeenUpdated()
        ' Cleared again by SaveItemsToStorage.
        Me.ListUpdated = True

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)

        Me.Hide()

    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddItem()
    End Sub


    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveItemsInListView(Me.treAitObjects, True)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveItemsInListView(Me.treAitObjects, False)

    End Sub

    ''' <summary>
    ''' Enter in the code box adds the typed codes, the same as the Add button.
    ''' </summary>
    Private Sub txtTopicsToEmbed_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTopicsToEmbed.KeyDown
        If e.KeyCode = Keys.Enter Then
            AddItem()
        End If
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Me.InsertFavouriteIntoTopicText("")
    End Sub

    Private Sub lstviewObjects_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.InsertFavouriteIntoTopicText("")
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemRemoveToolStripMenuItem.Click
        Me.DeleteItem()
    End Sub

    Private Sub InsertIntoTopicToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemEmbedInTopicToolStripMenuItem.Click
        Me.InsertFavouriteIntoTopicText("Embed")
    End Sub

    Private Sub mnuItemPasteAsTextInTopicToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemPasteAsTextInTopicToolStripMenuItem.Click
        Me.InsertFavouriteIntoTopicText("Paste")

    End Sub

    Private Sub CopyObjectCodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemCopyObjectCodeToolStripMenuItem.Click
        Me.CopyObjectID()
    End Sub

    ''' <summary>
    ''' Starts from the full set of entries, then switches off what the selected type cannot use.
    ''' Enter and double-click pass no override, so insertion uses the topic's stored Action; the
    ''' [Enter] mark goes on the entry matching that Action.
    ''' </summary>
    Private Sub mnuTopics_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mnuObjectsContext.Opening
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            Dim ThisAitObject As AitObjects = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects)

            ' Set the default items on
            Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = True
            Me.mnuItemCopyObjectCodeToolStripMenuItem.Enabled = True
            Me.mnuItemEmbedInTopicToolStripMenuItem.Enabled = True
            Me.mnuItemRemoveToolStripMenuItem.Enabled = True
            Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Enabled = True
            Me.mnuItemResetDescriptionToolStripMenuItem.Enabled = True
            Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Enabled = False
            Me.mnuItemEmbedInTopicToolStripMenuItem.Text = "Insert into topic [Enter]"
            Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Visible = False

            If ThisAitObject.ObjectType <> AitextrasObjectType.ObjectType.Topic Then
                ' This is not a topic, so disable toggle
                Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
            End If
            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Topic Then
                Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Visible = True
                If ThisAitObject.Action = "Embed" Then
                    Me.mnuItemEmbedInTopicToolStripMenuItem.Text = "Embed into topic [Enter]"
                    Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Text = "Paste as text into topic"
                Else
                    Me.mnuItemEmbedInTopicToolStripMenuItem.Text = "Embed into topic"
                    Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Text = "Paste as text into topic [Enter]"

                End If
            End If

            ' Folders keep Remove and rename, and are the only type whose own export entry is
            ' enabled.
            If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                ' This is a folder, so disable the object items
                Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
                Me.mnuItemCopyObjectCodeToolStripMenuItem.Enabled = False
                Me.mnuItemEmbedInTopicToolStripMenuItem.Enabled = False
                Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Enabled = True
                Me.mnuItemResetDescriptionToolStripMenuItem.Enabled = False

            End If
        Else
            'disable the menu items which should not be enabled
            Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Enabled = False
            ' With nothing selected, every object-specific entry is off.
            Me.mnuItemCopyObjectCodeToolStripMenuItem.Enabled = False
            Me.mnuItemEmbedInTopicToolStripMenuItem.Enabled = False
            Me.mnuItemRemoveToolStripMenuItem.Enabled = False
            Me.mnuItemResetDescriptionToolStripMenuItem.Enabled = False
            Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Enabled = False
            Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so Cancel, an emptied box and unchanged text all
    ''' leave the description alone. A folder has only one name, so its Description follows the
    ''' private one.
    ''' </summary>
    Private Sub UpdateDescriptionforYouOnly()
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            Dim ThisAitObject As AitObjects = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects)
            Dim CurrentDescription As String = ThisAitObject.PrivateDescription
            Dim NewDescription As String = ""
            NewDescription = InputBox("Enter your own description for this object:", sysvars.APP_NAME, CurrentDescription)
            If Not NewDescription = "" And Not (CurrentDescription = NewDescription) Then
                ThisAitObject.PrivateDescription = NewDescription

                ' If this is a Folder, then there is no description
                If ThisAitObject.ObjectType = AitextrasObjectType.ObjectType.Folder Then
                    ThisAitObject.Description = NewDescription

                End If
                ' The node label is rebuilt so the new description shows at once.
                Me.treAitObjects.SelectedNode.Text = ThisAitObject.NodeText
                SaveItemsToStorage()

            End If
        End If

    End Sub

    Private Sub UpdateDescriptionforYouOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Click
        UpdateDescriptionforYouOnly()

    End Sub

    Private Sub OpenLogWindowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogWindowToolStripMenuItem.Click
        ' Shows the shared progress form for reading the log and enables its Close button.
        General.ProgressForm.Show()
        General.ProgressForm.btnClose.Enabled = True
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        ' Opens the favourites page under the common help address.
        Help.LaunchHelp(CommonSysVars.HELP_URL & "aitextrapi-favourites", "")
    End Sub

    ''' <summary>
    ''' Non-variable objects fetch their current description from the library; variables keep their
    ''' stored Description. The private description is then reset to it. A failed lookup throws
    ''' before either field changes, and it is silently ignored.
    ''' </summary>
    Private Sub ResetDescriptionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemResetDescriptionToolStripMenuItem.Click
        If Not Me.treAitObjects.SelectedNode Is Nothing Then
            'Get the description of the selected object from the library
            Try
                Dim ThisAitObject As AitObjects = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects)
                ' If this is a Folder, then there is no description
                If ThisAitObject.ObjectType <> AitextrasObjectType.ObjectType.Folder Then
                    If ThisAitObject.ObjectType <> AitextrasObjectType.ObjectType.Variable Then
                        Dim ObjectDetail As AuthorIT.API.Dto.ObjectBrief
                        ObjectDetail = Me._objectService.GetObjectBrief(ThisAitObject.ObjectID)
                        ThisAitObject.Description = ObjectDetail.Description
                    End If
                    ThisAitObject.PrivateDescription = ThisAitObject.Description
                    Me.treAitObjects.SelectedNode.Text = ThisAitObject.NodeText
                    SaveItemsToStorage()

                End If
            Catch ex As Exception

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Ctrl+Up and Ctrl+Down move the node, Ctrl+C copies its code, Delete removes it, F2 renames
    ''' it, Enter inserts it with its stored action and Insert jumps to the code box.
    ''' </summary>
    Private Sub treAitObjects_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treAitObjects.KeyDown
        If e.Control = True And e.KeyCode = Keys.Down Then
            MoveItemsInListView(Me.treAitObjects, False)
        ElseIf e.Control = True And e.KeyCode = Keys.Up Then
            MoveItemsInListView(Me.treAitObjects, True)
        ElseIf e.Control = True And e.KeyCode = Keys.C Then
            CopyObjectID()
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteItem()
        ElseIf e.KeyCode = Keys.F2 Then
            UpdateDescriptionforYouOnly()
        ElseIf e.KeyCode = Keys.Enter Then
            InsertFavouriteIntoTopicText("")
        ElseIf e.KeyCode = Keys.Insert Then
            txtTopicsToEmbed.Focus()
        End If
    End Sub

    Private Sub btnAddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolder.Click
        AddFolder("New folder")

    End Sub

    Private Sub treAitObjects_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles treAitObjects.DoubleClick
        Me.InsertFavouriteIntoTopicText("")

    End Sub

    Private Sub treAitObjects_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles treAitObjects.NodeMouseClick
        ' Select the item on right click so it is selected for the menu
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.treAitObjects.SelectedNode = e.Node
        End If
    End Sub

    Private Sub ViewTipToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewTipToolStripMenuItem.Click


        Dim f = New frmTip
        ' The checkbox shows the inverse of DefShowTip2 because it asks whether to hide the tip.
        f.chkDontShow.Checked = Not My.Settings.DefShowTip2
        f.ShowDialog()

    End Sub

    Private Sub OptionsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem1.Click
        Dim OptionDialog As New dlgFavouriteOptions
        OptionDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' In replace mode, the file's list for this library becomes ObjectList, and the tree is
    ''' rebuilt from it and saved. That save also writes the list into FavouritesLibraryData, the
    ''' settings and the files.
    ''' </summary>
    Private Sub AndReplaceAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AndReplaceAllToolStripMenuItem.Click

        If Not My.Settings.DefExportImportFolder = "" Then
            ' Opens the dialog in the folder used by the last import or export.
            Me.ImportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        End If
        If Me.ImportFavourites.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Logs.WriteLogDebug(1, "Importing and replacing all favourites from: " & Me.ImportFavourites.FileName)
                Dim JSONData As String = System.IO.File.ReadAllText(Me.ImportFavourites.FileName)
                ' ObjectList is passed ByRef so the import can swap the field for the file's list.
                Me.ImportItemsFromJSON(Me.ObjectList, JSONData, False)
                Me.PopulateTreeViewWithObjects(Me.ObjectList)

                ' Saving rebuilds the list from the tree, so anything PopulateTreeViewWithObjects
                ' could not place is not kept.
                SaveItemsToStorage()
                ' Save to the export directory
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(Me.ImportFavourites.FileName)
                My.Settings.Save()
            Catch ex As Exception
                MsgBox("Error importing favourites. See logs for details.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
                Logs.WriteLogDebugWithException(1, "Error importing favourites favourites. " & ex.Message, ex)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' In append mode, the file's items for this library are added after the current ones, with
    ''' their folder IDs shifted, and the result is rebuilt and saved.
    ''' </summary>
    Private Sub AndAddToEndOfListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AndAddToEndOfListToolStripMenuItem.Click
        If Not My.Settings.DefExportImportFolder = "" Then
            Me.ImportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        End If
        If Me.ImportFavourites.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Logs.WriteLogDebug(1, "Importing and adding to end of the list favourites from: " & Me.ImportFavourites.FileName)
                Dim JSONData As String = System.IO.File.ReadAllText(Me.ImportFavourites.FileName)
                ' True selects the append branch, which renumbers the imported folders before
                ' adding them.
                Me.ImportItemsFromJSON(Me.ObjectList, JSONData, True)
                Me.PopulateTreeViewWithObjects(Me.ObjectList)
                SaveItemsToStorage()
                ' Save to the export directory
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(Me.ImportFavourites.FileName)
                My.Settings.Save()
            Catch ex As Exception
                MsgBox("Error importing favourites. See logs for details.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
                Logs.WriteLogDebugWithException(1, "Error importing favourites favourites. " & ex.Message, ex)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Although every key is visited, only the current library's entry is copied, so the file holds
    ''' one library, in the shape ImportItemsFromJSON reads.
    ''' </summary>
    Private Sub ExportFavouritesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportFavouritesToolStripMenuItem.Click
        If Not My.Settings.DefExportImportFolder = "" Then
            Me.ExportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        End If

        If Me.ExportFavourites.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Logs.WriteLogDebug(1, "Exporting all favourites to: " & Me.ExportFavourites.FileName)
                Dim OutputDict As New Dictionary(Of String, List(Of AitObjects))
                ' Reads FavouritesLibraryData, which holds the state of the last save; every tree
                ' edit above saves, so the two normally agree.
                For Each LibraryName As String In Me.FavouritesLibraryData.Keys
                    If LibraryName = Me.LibraryName Then
                        OutputDict.Add(LibraryName, Me.FavouritesLibraryData(LibraryName))
                    End If
                Next
                Dim JSON As String = JsonConvert.SerializeObject(OutputDict, Formatting.Indented)
                IO.File.WriteAllText(Me.ExportFavourites.FileName, JSON)

                ' Save to the export directory
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(Me.ExportFavourites.FileName)
                My.Settings.Save()
            Catch ex As Exception
                MsgBox("Error exporting favourites. See logs for details.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
                Logs.WriteLogDebugWithException(1, "Error export favourites favourites. " & ex.Message, ex)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Exports one folder and its items under the current library's name, so the file can be
    ''' brought back with either import command.
    ''' </summary>
    Private Sub mnuItemExportThisFavouritesFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemExportThisFavouritesFolderToolStripMenuItem.Click
        If Not My.Settings.DefExportImportFolder = "" Then
            Me.ExportFavourites.InitialDirectory = My.Settings.DefExportImportFolder
        End If

        If Me.ExportFavourites.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                ' The selection is checked only after the dialog closes; if it is not a folder,
                ' nothing is written.
                If Me.treAitObjects.SelectedNode Is Nothing Then
                    Exit Sub
                End If
                Dim AitObject As AitObjects = CType(Me.treAitObjects.SelectedNode.Tag, AitObjects)


                If AitObject.ObjectType <> AitextrasObjectType.ObjectType.Folder Then
                    Exit Sub
                End If
                Logs.WriteLogDebug(1, "Exporting favourites from '" & AitObject.Description & "' folder to: " & Me.ExportFavourites.FileName)
                Dim ListObject As New List(Of AitObjects)
                ' Picks the folder itself plus every item whose FolderID names it, in ObjectList
                ' order. Because a save writes each folder before its items, the folder comes
                ' first, as PopulateTreeViewWithObjects needs after an import.
                For Each ListItem As AitObjects In Me.ObjectList
                    If ListItem.FolderID = AitObject.ObjectID Or (ListItem.ObjectType = AitextrasObjectType.ObjectType.Folder And ListItem.ObjectID = AitObject.ObjectID) Then
                        ListObject.Add(ListItem)
                    End If
                Next
                Dim OutputDict As New Dictionary(Of String, List(Of AitObjects))
                ' Keyed by the current library, so ImportItemsFromJSON finds the entry only in a
                ' library of the same name.
                OutputDict.Add(Me.LibraryName, ListObject)

                Dim JSON As String = JsonConvert.SerializeObject(OutputDict, Formatting.Indented)
                IO.File.WriteAllText(Me.ExportFavourites.FileName, JSON)

                ' Save to the export directory
                My.Settings.DefExportImportFolder = System.IO.Path.GetDirectoryName(Me.ExportFavourites.FileName)
                My.Settings.Save()
            Catch ex As Exception
                MsgBox("Error exporting favourites. See logs for details.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
                Logs.WriteLogDebugWithException(1, "Error export favourites favourites. " & ex.Message, ex)
            End Try

        End If


    End Sub

    '-------------------------------------------------------------------------------
    '	ExtractValidObjectsCodesFromCommaSeparatdString
    '
    '	Purpose: Extracts valid object codes from a comma delimited string
    Public Function ExtractValidObjectsCodesFromCommaSeparatdString(ByRef EmbedObjectStrings As String, ByVal Silent As Boolean, ByVal InvalidObjects As List(Of String)) As List(Of AitObjects)
        ' Passes the panel's object and variable services to the shared parser; the caller's
        ' InvalidObjects list collects the rejected codes.
        Return Favourites.ExtractObjectss(Me._objectService, Me._variableService, EmbedObjectStrings, Silent, InvalidObjects)
    End Function

    '-----------------------------------------------------------------------------------------------------

    Public Function IsValidCodeToToUseAsFavourite(ByRef ThisObjectString As String, ByRef IsObject As Boolean, ByRef ErrorMessage As String) As Boolean
        ' Checks a single code with the panel's services; IsObject and ErrorMessage come back
        ' through ByRef.
        Return Favourites.IsValidCodeToToUseAsFavourite(Me._objectService, Me._variableService, ThisObjectString, IsObject, ErrorMessage)
    End Function


End Class
