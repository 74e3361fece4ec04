' Turns typed codes into favourites and puts a favourite into the open topic through the host's
' proxy. ExtractObjectss splits a comma list and passes each code to
' IsValidCodeToToUseAsFavourite, which decides whether it names a library object or a variable. It
' returns one AitObjects per valid code and rewrites the caller's string to hold only the valid
' object IDs. InsertFavouriteIntoTopicText hands a stored favourite to InsertObjectIntoTopicText,
' which either opens the paste dialog or sends TextInsertArgs to the proxy. TreeUpdateCount is
' module-wide state that saves raise and panels compare against.
Imports AuthorIT.API
Imports AuthorIT.API.Services
Imports AuthorIT.Extensibility

''' <summary>
''' The favourites shared by the Favourites window and panel: where they are stored, how typed codes
''' become favourites, and how a favourite is inserted into the open topic.
''' </summary>
Public Module Favourites

    ''' <summary>
    ''' Raised by every save of the favourites file. A panel that sees it pass the count it last
    ''' knew reloads the file.
    ''' </summary>
    Public TreeUpdateCount As Integer = 0

    Public Function GetDefaultJSONFullFileName() As String
        ' The default path is the Documents folder, then a folder named by APP_SHORT_NAME, then
        ' favourites.json.
        Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), sysvars.APP_SHORT_NAME, "favourites.json")
    End Function

    ''' <summary>
    ''' The file chosen in the favourites options, or the default file when none is chosen.
    ''' </summary>
    Public Function GetJSONFullFileName() As String
        ' VB string equality treats Nothing as "", so an unset setting also falls back to the
        ' default file.
        If My.Settings.DefFavJSONFIle = "" Then
            Return GetDefaultJSONFullFileName()
        End If
        Return My.Settings.DefFavJSONFIle
    End Function

    ''' <summary>
    ''' The panel's insert: the favourite goes in at the cursor through the proxy, as from the
    ''' Favourites window, with its own Action.
    ''' </summary>
    Public Sub InsertFavouriteIntoTopicText(ByVal applicationContext As ApplicationContext, ByVal authenticationService As Authentication, ByVal TextEditor As TopicTextEditor, ByVal ThisAitObject As AitObjects, ByVal QuickInsert As Boolean, ByVal Proxy As AitApplicationProxy)
        ' The favourite's Action sets Embed: any value other than ACTION_EMBED gives False, and
        ' for a topic that opens the paste dialog.
        InsertObjectIntoTopicText(Proxy, ThisAitObject.ObjectID, ThisAitObject.ObjectType, ThisAitObject.Description, ThisAitObject.Action = ACTION_EMBED)
    End Sub

    ''' <summary>
    ''' Inserts the object at the cursor of the open topic through the host. A topic is embedded, or
    ''' pasted as text through frmInsertFavourite when Embed is False; a variable goes in by its
    ''' bracketed name, which its Description holds.
    ''' </summary>
    Public Sub InsertObjectIntoTopicText(ByVal Proxy As AitApplicationProxy, ByVal ObjectID As Integer, ByVal ObjectType As AitextrasObjectType.ObjectType, ByVal Description As String, ByVal Embed As Boolean)
        Logs.WriteLogDebug(1, "Inserting object into topic: " & Description & " (" & ObjectID & ")")

        ' Only a topic is pasted as text, through the dialog, which then does the insert itself.
        ' For hyperlinks, file objects and variables Embed is ignored.
        If ObjectType = AitextrasObjectType.ObjectType.Topic And Not Embed Then
            Dim PasteForm As New frmInsertFavourite
            PasteForm._proxy = Proxy
            PasteForm.TopicObjectIDToInsert = ObjectID
            PasteForm.ShowDialog()
            Return
        End If

        ' InsertParagraph False puts the object inline at the cursor rather than in a new
        ' paragraph.
        Dim InsertArgs As New TextInsertArgs()
        InsertArgs.InsertParagraph = False
        InsertArgs.ObjectID = ObjectID
        InsertArgs.SelectionBehaviour = SelectionBehaviour.SelectionAfterInserted
        ' A Folder matches no case, so ObjectType keeps its default, the first AitObjectType
        ' value, TopicNode.
        Select Case ObjectType
            Case AitextrasObjectType.ObjectType.Topic
                InsertArgs.ObjectType = AitObjectType.TopicNode
            Case AitextrasObjectType.ObjectType.Hyperlink
                InsertArgs.ObjectType = AitObjectType.Hyperlink
            Case AitextrasObjectType.ObjectType.FileObject
                InsertArgs.ObjectType = AitObjectType.FileObject
            Case AitextrasObjectType.ObjectType.Variable
                InsertArgs.ObjectType = AitObjectType.Variable
                ' For a variable the Description is the whole typed code with its angle brackets,
                ' for example "<ProductName>", and ObjectID is 0.
                InsertArgs.Text = Description
        End Select

        Try
            ' A failed insert is only logged; the user sees no message.
            Proxy.InsertText(InsertArgs)
        Catch ex As Exception
            Logs.WriteLogDebugWithException(1, "ERROR: Could not insert object into topic.", ex)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '	ExtractObjectss
    '
    '	Purpose: Extracts valid object codes from a comma delimited string
    Public Function ExtractObjectss(ByVal objectService As ObjectCommon, ByVal variableService As Variable, ByRef EmbedObjectStrings As String, ByVal Silent As Boolean, ByVal InvalidObjects As List(Of String)) As List(Of AitObjects)
        Logs.WriteLogDebug(4, "In ExtractTopics")
        Dim ObjectListing As New List(Of AitObjects)
        Dim ObjectStrings() As String
        Dim ThisObjectString As String
        Dim ErrorMessage As String
        Dim IsObject As Boolean
        Try


            ' Entries are trimmed one by one below, so "12, 34" yields "12" and "34".
            ObjectStrings = Split(EmbedObjectStrings, ",")
            ' The ByRef string is rebuilt from valid object IDs only. Input "12, <Name>, abc"
            ' leaves "12", returns two favourites and adds "abc" to InvalidObjects.
            EmbedObjectStrings = ""
            Dim MyAitObject As AitObjects
            For Each ThisObjectString In ObjectStrings
                ThisObjectString = Trim(ThisObjectString)
                Logs.WriteLogDebug(3, "Processing object: " & ThisObjectString)
                ErrorMessage = ""
                ' The call trims the code ByRef and sets IsObject, which picks the object or
                ' variable branch below.
                If IsValidCodeToToUseAsFavourite(objectService, variableService, ThisObjectString, IsObject, ErrorMessage) Then
                    If IsObject Then
                        Dim ObjectDetails As AuthorIT.API.Dto.ObjectBrief
                        ' The code is known to be numeric here, so CInt succeeds; the brief
                        ' supplies the stored ID, description and type.
                        ObjectDetails = objectService.GetObjectBrief(CInt(ThisObjectString))
                        MyAitObject = New AitObjects
                        MyAitObject.ObjectID = ObjectDetails.ObjectId
                        MyAitObject.Description = ObjectDetails.Description
                        MyAitObject.PrivateDescription = ObjectDetails.Description
                        MyAitObject.ObjectType = ObjectDetails.ObjectType
                        MyAitObject.Action = "Embed"
                        ObjectListing.Add(MyAitObject)
                        If EmbedObjectStrings = "" Then
                            EmbedObjectStrings = ThisObjectString
                        Else
                            EmbedObjectStrings = EmbedObjectStrings & "," & ThisObjectString
                        End If
                    Else
                        MyAitObject = New AitObjects
                        ' Variables have no object ID and are not added to EmbedObjectStrings, so
                        ' the rebuilt string lists only objects.
                        MyAitObject.ObjectID = 0
                        MyAitObject.Description = ThisObjectString
                        MyAitObject.PrivateDescription = ThisObjectString
                        MyAitObject.ObjectType = AitextrasObjectType.ObjectType.Variable
                        MyAitObject.Action = "Paste"
                        ObjectListing.Add(MyAitObject)
                    End If
                Else
                    Logs.WriteLogDebug(3, "Silent?: " & Silent)
                    ' Invalid codes always go to the caller's list; Silent only suppresses the
                    ' message box.
                    InvalidObjects.Add(ThisObjectString)
                    If Not Silent Then
                        MsgBox(ErrorMessage, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                    End If
                End If
            Next
            Logs.WriteLogDebug(3, "Cleansed EmbedTopicStrings: " & EmbedObjectStrings)
            Logs.WriteLogDebug(3, "Current Topics: " & ObjectListing.Count)
        Catch ex As Exception
            ' Any exception ends the loop; the favourites built so far are still returned, and
            ' EmbedObjectStrings holds only their IDs.
            Logs.WriteLogDebug(1, "Error: " & ex.Message)
        End Try
        Return ObjectListing
    End Function

    '-----------------------------------------------------------------------------------------------------

    Public Function IsValidCodeToToUseAsFavourite(ByVal objectService As ObjectCommon, ByVal variableService As Variable, ByRef ThisObjectString As String, ByRef IsObject As Boolean, ByRef ErrorMessage As String) As Boolean
        ' The checks run in a fixed order: angle brackets mean a variable, otherwise the code must
        ' be numeric, exist, be a topic, hyperlink or file object, and not be a variant. The first
        ' failure sets ErrorMessage and returns False.
        Logs.WriteLogDebug(4, "In IsValidTopicToEmbed: " & ThisObjectString & " - " & Mid(ThisObjectString, Len(ThisObjectString)))
        Dim VariableName As String
        Try
            IsValidCodeToToUseAsFavourite = True
            ' The trim goes back through ByRef, so the caller's string changes too.
            ThisObjectString = Trim(ThisObjectString)
            'if enclosed in <>, assume the object is a variable
            If Mid(ThisObjectString, 1, 1) = "<" And Mid(ThisObjectString, Len(ThisObjectString)) = ">" Then
                ' Get the variable name
                VariableName = Mid(ThisObjectString, 2, Len(ThisObjectString) - 2)
                Try
                    ' Only a throw counts as failure; the returned variable is not used. An empty
                    ' name, as from "<>", is still looked up.
                    variableService.GetByName(VariableName)
                    IsObject = False
                    IsValidCodeToToUseAsFavourite = True
                Catch ex As Exception
                    IsObject = False
                    IsValidCodeToToUseAsFavourite = False
                    ErrorMessage = "ERROR: Invalid variable name: " & VariableName
                End Try
                Exit Function
            Else
                ' IsObject is set before the object checks, so it stays True even when a later
                ' check fails. Callers read it only after a True result.
                IsObject = True
            End If

            Logs.WriteLogDebug(4, "Processing object: " & ThisObjectString)
            'Firstly, check that the object is an integer
            If Not IsNumeric(ThisObjectString) Then
                Logs.WriteLogDebug(1, "    ERROR: Invalid Object ID: " & ThisObjectString)
                ErrorMessage = " ERROR: Invalid Object ID: " & ThisObjectString
                IsValidCodeToToUseAsFavourite = False
                Exit Function
            Else
                Logs.WriteLogDebug(4, "Object ID is a string")
            End If
            'check if the topic exists
            If Not (objectService.CheckExists(ThisObjectString)) Then
                Logs.WriteLogDebug(1, "    ERROR: Object is not a valid object: " & ThisObjectString)
                ErrorMessage = "ERROR: Object is not a valid objecttopic: " & ThisObjectString
                IsValidCodeToToUseAsFavourite = False
                Exit Function

            Else
                Logs.WriteLogDebug(4, "Object exists")
            End If
            'check if the object is a topic, FileObject or hyperlink
            Dim ObjectDetails As AuthorIT.API.Dto.ObjectBrief = objectService.GetObjectBrief(ThisObjectString)
            ' Book, Style and any other type fail here, even though they exist in the library.
            If ObjectDetails.ObjectType <> AuthorIT.API.Dto.ObjectType.Topic And _
                ObjectDetails.ObjectType <> AuthorIT.API.Dto.ObjectType.Hyperlink And _
                ObjectDetails.ObjectType <> AuthorIT.API.Dto.ObjectType.FileObject Then
                Logs.WriteLogDebug(1, "    ERROR: Object is not a topic, file object, or hyperlink: " & ThisObjectString)
                ErrorMessage = "ERROR: Object is not a topic, file object, or hyperlink: " & ThisObjectString
                IsValidCodeToToUseAsFavourite = False
                Exit Function
            Else
                Logs.WriteLogDebug(4, "Valid object type")
            End If

            'check the topic is not a variant
            If ObjectDetails.VariantParentId > 0 Then
                ' A VariantParentId above zero marks a variant; zero passes as a primary object.
                Logs.WriteLogDebug(1, "    ERROR: Topic is a variant topic. Only primary object can be added: " & ThisObjectString)
                ErrorMessage = "ERROR: Topic is a variant topic. Only primary object can be added: " & ThisObjectString
                IsValidCodeToToUseAsFavourite = False
                Exit Function
            End If
            Logs.WriteLogDebug(2, "    Valid Topic: " & ObjectDetails.Description & " (" & ObjectDetails.ObjectId & ")")
            IsValidCodeToToUseAsFavourite = True

        Catch ex As Exception
            Logs.WriteLogDebug(1, "Error: " & ex.Message)
            ' Errors from the services are reported as invalid codes, with the exception text as
            ' the message.
            ErrorMessage = ex.Message
            IsValidCodeToToUseAsFavourite = False
        End Try
    End Function

End Module
