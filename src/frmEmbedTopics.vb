Imports AuthorIT.API.Dto
Imports AuthorIT.API.Services
Imports Newtonsoft.Json
''' <summary>
''' Edits happen in the list view only. EmbedTopicsList is read just to fill the view and to sort,
''' and btnOK_Click saves from the view's rows.
''' </summary>
Public Class frmEmbedTopics

    Public ContainerTopicID As Integer                      'The ID of the container topic
    ''' <summary>
    ''' Must be set before the form loads, or PopulateLstviewTopics throws and Load logs the error.
    ''' UpdateTopicNow replaces it with the list read back from the variable.
    ''' </summary>
    Public EmbedTopicsList As List(Of Topics)               'List of topics and actions
    Public AutoEmbedTopicsVarID As Integer                  'The ID of the topics list variable that triggers auto-embedding.
    Private objectService As AuthorIT.API.Services.ObjectCommon
    Private variableService As AuthorIT.API.Services.Variable
    Private styleService As AuthorIT.API.Services.Style
    Private topicService As AuthorIT.API.Services.Topic
    Public AutoEmbedTopicsForm As New frmAutoEmbedTopics    'AutoEmbedTopics window
    ''' <summary>
    ''' Must not be Nothing before UpdateTopicNow runs, because its Count is read there. When it is
    ''' empty, GetStyles fills it and CharStyles, and later runs reuse those entries.
    ''' </summary>
    Public ParaStyles As Dictionary(Of Integer, String)     'Holds a list of the current para styles used to populate the embed list
    Public CharStyles As Dictionary(Of Integer, String)     'Holds a list of the current char styles used to populate the AutoEmbedTopics style
    Public DefaultParaStyle As ObjectBrief                  'The user's default para style
    Private libraryAlias As String = "MainLibrary"          'The library to switch to
    'Library configuration
    Public libraryConfigList As AuthorIT.API.Configuration.LibraryConfigurationList
    ''' <summary>
    ''' Username and Password must be set before Load, which uses them to log in to libraryAlias.
    ''' </summary>
    Public Username As String
    Public Password As String
    ''' <summary>
    ''' Set by ListHasBeenUpdated, which add, move, delete and the Embed and Paste menu items call.
    ''' Sorting rebuilds the view from EmbedTopicsList, so it would drop any such change made in
    ''' the view.
    ''' </summary>
    Private ListUpdated As Boolean                          'Has the list of topics been updated? If so, we can't sort.
    'list view columns
    Private Const LSTTOPICS_COL_ITEM As Integer = 0
    ''' <summary>
    ''' Each row's sub-items are, in order, the item's own empty text, Action, Desc and ID.
    ''' btnOK_Click and the menu handlers read Action at index 1 and ID at index 3, so the add order
    ''' in PopulateLstviewTopics and AddTopics must not change.
    ''' </summary>
    Private Const LSTTOPICS_COL_ACTION As Integer = 1
    Private Const LSTTOPICS_COL_DESC As Integer = 2
    Private Const LSTTOPICS_COL_ID As Integer = 3

    ''' <summary>
    ''' Load the window
    ''' </summary>
    Private Sub frmEmbedTopics_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Flag that the list has not been manually sorted (yet)
        ListUpdated = False
        'Create the application context object
        Dim api As New AuthorIT.API.ApplicationContext(libraryConfigList)
        'Create a log in service
        Dim authorizationService = api.GetServiceInstance(Of AuthorIT.API.Services.Authentication)()
        'Set key preview
        Me.KeyPreview = True
        'Load topics list
        Try
            'Initiate the Topic and Styles services
            topicService = api.GetServiceInstance(Of AuthorIT.API.Services.Topic)()
            styleService = api.GetServiceInstance(Of AuthorIT.API.Services.Style)()
            'Set log level
            If Not My.Settings.DebugLevel = "" Then
                ' The setting is copied only when it is not empty, so an empty setting leaves
                ' DEBUG_LEVEL as it was.
                DEBUG_LEVEL = My.Settings.DebugLevel
            End If
            'Log in
            Dim loginResponse As LoginResponse = authorizationService.Login(libraryAlias, Username, Password)
            ' Returning here leaves objectService and variableService unset and the list view
            ' without columns or rows.
            If loginResponse.Result <> LoginResult.Success Then
                'Failed to login
                MsgBox("Cannot connect: " & loginResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If
            'Initiate the object and variable services
            objectService = api.GetServiceInstance(Of AuthorIT.API.Services.ObjectCommon)()
            variableService = api.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            'Set the view for the embed list
            With lstviewTopics
                .View = View.Details
                .AllowColumnReorder = True
                .FullRowSelect = True
                .MultiSelect = True
                ' Column 0 shows the item's own text, which is always empty, so it is kept narrow.
                .Columns.Add("Item", 10)
                .Columns.Add("Action", 50)
                .Columns.Add("Desc", "Desc", 700)
                .Columns.Add("ID", "ID")
            End With
            'Get list of items
            PopulateLstviewTopics()
            txtTopicsToEmbed.Focus()
            'Set up the display
            If My.Settings.DefUpdateNow Then
                'Checks the 'update now?' checkbox by default
                Me.chkUpdateNow.Checked = True
            End If
        Catch ex As Exception
            WriteLogDebug(1, "Error loading window: " & ex.Message)
        End Try
    End Sub

#Region "Methods to manipulate list (in list view)"
    Private Sub PopulateLstviewTopics()
        'Populate the lstviewTopics with the contents of the list variable
        lstviewTopics.Items.Clear()
        For Each topic In EmbedTopicsList
            'Add the item
            Dim newItem As New ListViewItem()
            'The action (Embed/Paste)
            Dim itemSubItems As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "Action"
            itemSubItems.Text = topic.Action
            newItem.SubItems.Add(itemSubItems)
            'The description
            itemSubItems = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "Desc"
            itemSubItems.Text = topic.Description
            newItem.SubItems.Add(itemSubItems)
            'The ID
            itemSubItems = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "ID"
            itemSubItems.Text = topic.ID
            newItem.SubItems.Add(itemSubItems)
            lstviewTopics.Items.Add(newItem)
        Next
    End Sub

    Private Sub SortListAlphabetically()
        'Sorts the list of topics alphabetically, based on their description.
        'First, check the list has not been reordered.
        If ListUpdated Then
            MsgBox("You can only sort an unmodified list. Close and re-open this window.", MsgBoxStyle.OkOnly, APP_NAME)
            Exit Sub
        End If
        'Use a LINQ object to sort the current list
        Dim LINQsort = From topic In EmbedTopicsList Order By topic.Description Ascending
        'Convert LINQ object to list
        Dim SortedList = LINQsort.ToList()
        'Replace the current list with the sorted one
        EmbedTopicsList.Clear()
        ' SortedList was built by ToList before the Clear above. The LINQ query is deferred, so
        ' enumerating it after Clear would yield nothing.
        For Each topic In SortedList
            ' Refilling in place keeps the same List object, so any other holder of this reference
            ' sees the sorted order.
            EmbedTopicsList.Add(topic)
        Next
        PopulateLstviewTopics()
    End Sub
#End Region
    ''' <summary>
    ''' Adds a topic to the list.
    ''' </summary>
    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        AddTopics()
    End Sub
    ''' <summary>
    ''' Adds a list of topics to the list below.
    ''' </summary>
    Private Sub AddTopics()
        Dim topics As New List(Of Topics)
        Dim topic As Topics
        Dim topiccode As String
        Dim InvalidTopiccodes As List(Of String)
        Dim location As Integer = -1
        ' A location of -1 means append. Otherwise the new topics go in below the last entry of
        ' SelectedItems.
        If lstviewTopics.SelectedItems.Count > 0 Then
            'The new item will be inserted below the selected item in the list header. If
            'no item is selected, it will be added to the end of the list.            
            location = lstviewTopics.SelectedItems(lstviewTopics.SelectedItems.Count - 1).Index
        End If
        'Retrieve and validate topic codes.
        InvalidTopiccodes = New List(Of String)
        ' Codes that ExtractTopics rejects come back in InvalidTopiccodes, which is put back into
        ' the textbox after the loop.
        topics = ReUse.ExtractTopics(objectService, txtTopicsToEmbed.Text, False, InvalidTopiccodes)
        'Add the new items to the list using the selected action.
        For Each topic In topics
            'Add the item to the list of items on screen
            Dim newItem As New ListViewItem()
            'The action (embed/paste)
            Dim itemSubItems As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "Action"
            ' New rows always start as Embed. Paste is set afterwards through the context menu.
            itemSubItems.Text = "Embed"
            newItem.SubItems.Add(itemSubItems)
            'The description
            itemSubItems = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "Desc"
            itemSubItems.Text = topic.Description
            newItem.SubItems.Add(itemSubItems)
            'The ID
            itemSubItems = New ListViewItem.ListViewSubItem()
            itemSubItems.Name = "ID"
            itemSubItems.Text = topic.ID
            newItem.SubItems.Add(itemSubItems)
            'Add the item
            If location >= 0 Then
                'Insert item below selected line
                location = location + 1
                ' location is advanced before each insert, so a batch keeps its typed order. With
                ' index 2 selected, three new topics land at 3, 4 and 5.
                lstviewTopics.Items.Insert(location, newItem)
            Else
                'No item selected, so insert at end of list
                lstviewTopics.Items.Add(newItem)
            End If
            ListHasBeenUpdated()
        Next
        'Re-select new topics
        lstviewTopics.SelectedItems.Clear()
        ' After the loop location points at the last inserted row. If no topic was valid, it still
        ' points at the originally selected row.
        If location >= 0 Then
            lstviewTopics.Items(location).Selected = True
        ElseIf lstviewTopics.Items.Count > 0 Then
            lstviewTopics.Items(lstviewTopics.Items.Count - 1).Selected = True
        End If
        lstviewTopics.Focus()
        'Delete added topics from the textbox
        txtTopicsToEmbed.Text = ""
        'Display any invalid topic codes in the topic box
        For Each topiccode In InvalidTopiccodes
            If txtTopicsToEmbed.Text = "" Then
                txtTopicsToEmbed.Text = topiccode
            Else
                ' Rejected codes are rejoined with commas and no spaces, so they can be corrected
                ' and added again.
                txtTopicsToEmbed.Text = txtTopicsToEmbed.Text & "," & topiccode
            End If
        Next
        'Select the text
        txtTopicsToEmbed.SelectAll()
    End Sub
    ''' <summary>
    ''' Moves an item in the embed list up
    ''' </summary>
    Private Sub btnUp_Click(sender As System.Object, e As System.EventArgs) Handles btnUp.Click
        MoveItemsInListView(lstviewTopics, True)
    End Sub
    ''' <summary>
    ''' Moves an item in the embed list down
    ''' </summary>
    Private Sub btnDown_Click(sender As System.Object, e As System.EventArgs) Handles btnDown.Click
        MoveItemsInListView(lstviewTopics, False)
    End Sub
    ''' <summary>
    ''' Moves list items up/down within a list view control.
    ''' </summary>
    ''' <param name="lvwListView">The listview control</param>
    ''' <param name="blnMoveUp">True to move list items up by one position, False to move list items down by one position.</param>
    Private Sub MoveItemsInListView(ByRef lvwListView As ListView, _
                             ByVal blnMoveUp As Boolean)
        Dim lngMoveToPosition As Integer
        Dim aryMoveArray As List(Of Integer)
        Dim item As ListViewItem
        Try
            ' The flag is set even when nothing moves, such as when nothing is selected or a row
            ' is already at the edge.
            ListHasBeenUpdated()
            ' This is the edge row for the chosen direction. If any selected row is already on it,
            ' the whole move is cancelled, so the block keeps its shape. For example, moving rows
            ' 0 and 2 up does nothing.
            lngMoveToPosition = lvwListView.Items.Count - 1 'default is to move down
            'Set the row to the top of the list if moving up
            If blnMoveUp Then
                lngMoveToPosition = 0
            End If
            'Create a list to hold the index of all selected items.
            aryMoveArray = New List(Of Integer)
            For Each item In lvwListView.SelectedItems
                'Put index of the selected item in the collection
                aryMoveArray.Add(item.Index)
                'Test to see if the selected item is already at the bottom or top as appropriate
                If item.Index = lngMoveToPosition Then
                    'The selected item is at the top (move up) or bottom (move down) so bail
                    Exit Sub
                End If
            Next
            ' Moving down is processed from the bottom. For rows 1 and 2, moving 2 to 3 and then 1
            ' to 2 works. Going top-down would move 1 to 2, push the old row 2 to index 1, and
            ' then move the already moved row again.
            If blnMoveUp = False Then
                'When moving down, start with the item closest to the bottom
                aryMoveArray.Reverse()
            End If
            'Move each selected item one position.
            For Each lngCurrentRow As Integer In aryMoveArray
                'Create a duplicate item to insert above/below the current row.
                Dim objListViewItemClone As ListViewItem = lvwListView.Items.Item(lngCurrentRow).Clone
                'remove the selected item
                lvwListView.Items(lngCurrentRow).Remove()
                If blnMoveUp Then
                    ' lngCurrentRow is at least 1 here, because the edge check above returned on
                    ' row 0.
                    lvwListView.Items.Insert(lngCurrentRow - 1, objListViewItemClone)
                Else
                    ' lngCurrentRow + 1 is at most the shrunken Count here, because the edge check ruled
                    ' out the last row.
                    lvwListView.Items.Insert(lngCurrentRow + 1, objListViewItemClone)
                End If
                'Show the item as selected
                objListViewItemClone.Selected = True
            Next
        Catch ex As Exception
            ' Errors are logged at level 3 and not rethrown. The Finally still returns focus to
            ' the list.
            WriteLogDebug(3, "MoveItemsInListView() has thrown an exception: " & ex.Message)
        Finally
            lvwListView.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' Remove an item from the embed list
    ''' </summary>
    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        DeleteItem()
    End Sub
    Public Sub DeleteItem()
        'Removes an embed item from the list
        Dim lngCurrentIndex As Integer
        ListHasBeenUpdated()
        If lstviewTopics.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        'remember the index so we can move to this index
        lngCurrentIndex = lstviewTopics.SelectedItems(0).Index
        For Each deleteme As ListViewItem In lstviewTopics.SelectedItems
            deleteme.Remove()
        Next
        If lstviewTopics.Items.Count > 0 Then
            If lngCurrentIndex = 0 Then
                lstviewTopics.Items(0).Selected = True
            Else
                If lngCurrentIndex >= lstviewTopics.Items.Count Then
                    lstviewTopics.Items(lngCurrentIndex - 1).Selected = True
                Else
                    lstviewTopics.Items(lngCurrentIndex).Selected = True
                End If
            End If
        End If
        lstviewTopics.Focus()
    End Sub
    ''' <summary>
    ''' Cancel
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Save the element list to the status variable, and (optionally) embed the list
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        WriteLogDebug(1, "Saving embedded topic list...")
        Try
            'Save the user preference to update the topic immediately
            My.Settings.DefUpdateNow = chkUpdateNow.Checked
            ' The preference is saved before the variable, so it persists even if Assign fails.
            My.Settings.Save()
            Dim myEmbedList As String = ""
            'Save the embed topic list in the topic's variable
            For Each myitem As ListViewItem In lstviewTopics.Items
                Dim strAction As String
                ' Any action text other than "Embed" is saved as P.
                If myitem.SubItems.Item(LSTTOPICS_COL_ACTION).Text = "Embed" Then
                    strAction = "E"
                Else
                    strAction = "P"
                End If
                WriteLogDebug(5, "Saving item..." & myitem.SubItems.Item(LSTTOPICS_COL_ID).Text)
                If myEmbedList = "" Then
                    ' The stored format is the action letter followed by the ID, comma separated,
                    ' as in "E12,P34". An empty list stores an empty string.
                    myEmbedList = strAction & myitem.SubItems.Item(LSTTOPICS_COL_ID).Text
                Else
                    myEmbedList = myEmbedList & "," & strAction & myitem.SubItems.Item(LSTTOPICS_COL_ID).Text
                End If
            Next
            'Update the variable
            Dim VariableAssignment As New AuthorIT.API.Dto.VariableAssignment With {.VariableId = AutoEmbedTopicsVarID,
                                                                                     .ObjectId = ContainerTopicID,
                                                                                     .Value = myEmbedList}

            WriteLogDebug(1, "Embedded Topic List: " & myEmbedList)
            WriteLogDebug(2, "Variable ID: " & AutoEmbedTopicsVarID)
            WriteLogDebug(2, "ObjectId: " & ContainerTopicID)
            ' The variable is assigned before UpdateTopicNow, which reads the list back from this
            ' variable rather than from the view.
            variableService.Assign(VariableAssignment)
            'Close window
            Me.Close()
            'If requested, update the topic now.
            If chkUpdateNow.Checked Then
                ' Any exception from UpdateTopicNow lands in the Catch below and shows the
                ' variable error message, even though Assign has already succeeded.
                UpdateTopicNow()
            End If
        Catch ex As Exception
            MsgBox("Error updating variable. Please check the topic is not open or locked by anyone. ", MsgBoxStyle.OkOnly, APP_NAME)
            WriteLogDebug(1, "Error updating variable: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a topic or list of comma separated topics to the embed list
    ''' </summary>
    Private Sub txtTopicsToEmbed_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtTopicsToEmbed.KeyDown
        'If key = return then add the topics to the embed list.
        If e.KeyCode = Keys.Return Then
            AddTopics()
        End If
    End Sub
    ''' <summary>
    ''' This runs without the options dialog. It passes no separate paragraphs, the default
    ''' paragraph style, no appended topic code, and -1 as the append style.
    ''' </summary>
    Private Sub UpdateTopicNowBasic()
        'Updates the topic immediately.
        Dim currentvariable As AuthorIT.API.Dto.Variable
        Dim thetopic As ObjectBrief
        'Show a progress form
        ProgressForm.Show()
        thetopic = objectService.GetObjectBrief(ContainerTopicID)
        'Get the autoembed variable's details
        currentvariable = Nothing
        If ReUse.GetAutoEmedVariable(variableService, currentvariable) Then
            'Get the value of the Embed Variable
            Dim AutoEmbedVariableAssignment = New AuthorIT.API.Dto.VariableAssignment With {.VariableId = currentvariable.VariableId}
            'Only update the object if it's a topic
            If thetopic.ObjectType <> ObjectType.Topic Then
                WriteLogDebug(1, "WARNING: Object is not a topic: " & thetopic.ObjectId)
            Else
                'Progress
                EmbedTopicsList = ReUse.GetAutoEmbedTopicsForContainerTopic(objectService, variableService, currentvariable.VariableId, thetopic, True)
                ReUse.EmbedTopics(objectService, topicService, thetopic, EmbedTopicsList, False, styleService.GetDefaultParagraphStyle.ObjectId, False, -1)
            End If
            'Progress
            ProgressForm.btnClose.Enabled = True
            WriteLogDebug(1, "Finished.")
            'Finished
            MsgBox("Finished", MsgBoxStyle.OkOnly, APP_NAME)
        End If
    End Sub
    Private Sub UpdateTopicNow()
        'Updates the topic immediately.
        Dim currentvariable As AuthorIT.API.Dto.Variable
        Dim thetopic As ObjectBrief
        'Show a progress form
        ProgressForm.Show()
        thetopic = objectService.GetObjectBrief(ContainerTopicID)
        'Get the autoembed variable's details
        currentvariable = Nothing
        If ReUse.GetAutoEmedVariable(variableService, currentvariable) Then
            'Get the style options from the user first.
            'Copy the para styles to the AutoEmbedTopicsList form
            AutoEmbedTopicsForm.FormParaStyles = New Dictionary(Of Integer, String)
            ' Styles are fetched only on the first run. Later runs reuse the cached dictionaries,
            ' as the log message states.
            If ParaStyles.Count <= 0 Then
                'retrieve styles
                GetStyles(styleService, ParaStyles, CharStyles, False)
            Else
                WriteLogDebug(1, "INFORMATION: Using cached styles. If you have added or removed styles since last running the plug-in, please close and re-open Author-it.")
            End If
            AutoEmbedTopicsForm.FormParaStyles = ParaStyles
            'Copy the character styles too
            AutoEmbedTopicsForm.FormCharStyles = CharStyles
            'Get the value of the Embed Variable
            Dim AutoEmbedVariableAssignment = New AuthorIT.API.Dto.VariableAssignment With {.VariableId = currentvariable.VariableId}
            'If OK is clicked then continue
            If AutoEmbedTopicsForm.ShowDialog = DialogResult.OK Then
                WriteLogDebug(1, "Embed Topics in Separate Paragraphs?: " & AutoEmbedTopicsForm.chkSepParas.Checked)
                WriteLogDebug(1, "Use Style: " & AutoEmbedTopicsForm.cmbUseStyle.Text & " (" & AutoEmbedTopicsForm.cmbUseStyle.SelectedValue & ")")
                WriteLogDebug(1, "Append Topic Code?: " & AutoEmbedTopicsForm.chkAppendTopicID.Checked)
                WriteLogDebug(1, "Use Style: " & AutoEmbedTopicsForm.cmbAppendStyle.Text & " (" & AutoEmbedTopicsForm.cmbAppendStyle.SelectedValue & ")")
                'Only update the object if it's a topic
                If thetopic.ObjectType <> ObjectType.Topic Then
                    WriteLogDebug(1, "WARNING: Object is not a topic: " & thetopic.ObjectId)
                Else
                    'Progress
                    EmbedTopicsList = ReUse.GetAutoEmbedTopicsForContainerTopic(objectService, variableService, currentvariable.VariableId, thetopic, True)
                    ' The SelectedValue of each combo box is passed on as the style identifier.
                    ReUse.EmbedTopics(objectService, topicService, thetopic, EmbedTopicsList, AutoEmbedTopicsForm.chkSepParas.Checked, AutoEmbedTopicsForm.cmbUseStyle.SelectedValue, AutoEmbedTopicsForm.chkAppendTopicID.Checked, AutoEmbedTopicsForm.cmbAppendStyle.SelectedValue)
                End If
                'Progress
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Finished.")
                'Finished
                MsgBox("Finished", MsgBoxStyle.OkOnly, APP_NAME)
            Else
                WriteLogDebug(1, "No topics updated.")
            End If
        End If
    End Sub
    Private Sub chkUpdateNow_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUpdateNow.CheckedChanged

    End Sub
    Private Sub EmbedToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EmbedToolStripMenuItem.Click
        'Sets the selected topics to be embedded
        ListHasBeenUpdated()
        For Each item As ListViewItem In lstviewTopics.SelectedItems
            item.SubItems.Item(LSTTOPICS_COL_ACTION).Text = "Embed"
        Next
    End Sub
    Private Sub PasteAsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PasteAsToolStripMenuItem.Click
        'Sets the selected topics to be pasted as text
        ListHasBeenUpdated()
        For Each item As ListViewItem In lstviewTopics.SelectedItems
            ' btnOK_Click saves any text other than "Embed" as P, so "Paste" is stored as P.
            item.SubItems.Item(LSTTOPICS_COL_ACTION).Text = "Paste"
        Next

    End Sub
    Private Sub lstviewTopics_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles lstviewTopics.KeyDown
        'Keyboard shortcuts to move, delete and insert topics
        If e.Control And (e.KeyCode = Keys.Down) Then
            MoveItemsInListView(Me.lstviewTopics, False)
        ElseIf e.Control And (e.KeyCode = Keys.Up) Then
            MoveItemsInListView(Me.lstviewTopics, True)
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteItem()
        ElseIf e.KeyCode = Keys.Insert Then
            'Focus the textbox control
            txtTopicsToEmbed.Focus()
        End If
    End Sub
    Private Sub SortAlphabeticallyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SortAlphabeticallyToolStripMenuItem.Click
        SortListAlphabetically()
    End Sub
    Private Sub ListHasBeenUpdated()
        'Any changes made to the list will disable the sort option.
        ListUpdated = True
    End Sub
End Class
