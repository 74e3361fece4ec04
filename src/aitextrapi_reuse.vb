' Registers a set of commands with the Author-it host and runs each one against the library
' through the Author-it API. The constructor adds one toolbar button and a set of context-menu
' entries. Which entries appear depends on the user's Windows domain and on a function-code
' setting. Each entry calls a thin click handler that forwards to a worker method. Each worker
' opens its own API session from the event's library settings and credentials and logs out in its
' Finally block; most of them also prepare the shared progress form and log, check the plug-in and
' licence, ask for confirmation or show a dialog, and loop over the selected objects. The re-use
' commands keep a comma-separated list of topic IDs in the AutoEmbedTopics variable, and they
' convert between tref elements in topic XML, [[e:ID]] text placeholders and inlined paragraph
' text.
Imports System.Windows.Forms
Imports AuthorIT
Imports AuthorIT.Extensibility
Imports System.Drawing
Imports AuthorIT.API
Imports AuthorIT.API.Services
Imports System.Xml
''' <summary>
''' The host creates one instance and passes in its proxy, so the fields below keep their values
''' across every command run while that instance lives.
''' </summary>
Public Class aitextrapi_reuse
    Implements IPlugin

    ''' <summary>
    ''' Rebuilt from My.Settings.Key and the session's licence folder at the start of each command,
    ''' so it always reflects the most recent run; InsertFavouriteObject passes its IsTrial flag on
    ''' to the favourites window.
    ''' </summary>
    Public ApplicationLicence As Licence
    Public TRIAL_LIMIT = 5
    ''' <summary>
    ''' Created on the first Insert Favourite click and kept afterwards, so later clicks re-show the
    ''' same window after handing it fresh session details.
    ''' </summary>
    Private FavouritesForm As frmFavourites
    ''' <summary>
    ''' Paragraph style cache keyed by style ID, paired with CharStyles. GetStyles fills it only
    ''' when it is empty at the start of AutoEmbedTopics, and it is then reused for the rest of this
    ''' instance's life. SelectEmbedTopics hands it to its form as it stands, so it is still empty
    ''' there if AutoEmbedTopics has not run yet.
    ''' </summary>
    Public ParaStyles As Dictionary(Of Integer, String)
    Public CharStyles As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Reassigned by AutoEmbedTopics, SplitTopics, ResolveEmbeddedTopics and both convert commands.
    ''' SelectEmbedTopics passes on whatever was last stored, which is Nothing if none of those
    ''' commands has run.
    ''' </summary>
    Public DefaultParaStyle As AuthorIT.API.Dto.ObjectBrief
    ''' <summary>
    ''' Host proxy received in the constructor. It is used to register the toolbar button and menu
    ''' entries, to raise refresh events in UpdateUI, and it is handed to the favourites window.
    ''' </summary>
    Dim _proxy As AitApplicationProxy

    ''' <summary>
    ''' Number of leading characters of a paragraph's text used as a split topic's description,
    ''' headings and search key. A 300-character paragraph gives a 250-character description; a
    ''' 40-character paragraph is used whole.
    ''' </summary>
    Private Const SPLIT_TOPIC_DESC_LENGTH = 250
    ''' <summary>
    ''' My.Settings.FunctionCode must equal this value for the gated context-menu entries to be
    ''' registered.
    ''' </summary>
    Private Const FUNCTION_CODE = "SHOWALL"

    ''' <summary>
    ''' Literal delimiters of a placeholder, so topic 42 is written as [[e:42]]. The _REGEX pair
    ''' below holds the same text escaped for a pattern, and both pairs must change together or the
    ''' two convert commands stop being inverses.
    ''' </summary>
    Private Const EMBED_PLACEHOLDER_STRAT As String = "[[e:"
    Private Const EMBED_PLACEHOLDER_END As String = "]]"
    Private Const EMBED_PLACEHOLDER_STRAT_REGEX As String = "\[\[e:"
    Private Const EMBED_PLACEHOLDER_END_REGEX As String = "\]\]"

    ''' <summary>
    ''' Runs once when the host loads the plug-in. It upgrades the stored settings, names the log,
    ''' registers the toolbar button and the allowed menu entries, and finally creates the empty
    ''' style caches.
    ''' </summary>
    Sub New(ByVal Proxy As AitApplicationProxy)
        _proxy = Proxy
        General.UpgradeSettings()
        Logs.strLogFileName = "aitextra.log"
        Dim oToolbarButtonArgs As ToolbarAddArgs

        'Enhancements
        Dim oContextButtonArgs As ContextMenuAddArgs
        Dim MachineDomainName As String
        ' Uppercased so the domain comparisons below do not depend on the case the system reports.
        MachineDomainName = UCase(Environment.UserDomainName)

        ' AIT Text Tools ====================================
        oToolbarButtonArgs = New ToolbarAddArgs
        oToolbarButtonArgs.PluginName = "Insert Favourite"
        oToolbarButtonArgs.TargetForm = TargetForm.DocumentViewerView
        oToolbarButtonArgs.TargetGroupName = "Insert"
        ' The toolbar button is registered for every user, unlike the context-menu entries further
        ' down.
        oToolbarButtonArgs.OnClick = AddressOf Me.InsertFavouriteObject
        oToolbarButtonArgs.IconImage = My.Resources.favourite
        oToolbarButtonArgs.TargetButtonName = "Favourites"

        ' The button args are complete before this call, which hands them to the host.
        _proxy.AddPluginToToolbar(oToolbarButtonArgs)

        ' Entries in this block are added only on either of two specific domains. The selection
        ' limits set on each entry are passed to the host along with it.
        If MachineDomainName = "SOLTAREL" Or MachineDomainName = "BRIVIVIO001" Then
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Set Re-use Topics..."
                ' Exactly one topic may be selected, which suits SelectEmbedTopics because it only
                ' ever works on the first selected object.
                .SelectedObjectsMin = 1
                .SelectedObjectsMax = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerSelectEmbedTopics
            End With
            _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)

            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Apply Re-use Topics (update topics)..."
                .SelectedObjectsMin = 1
                ' Unlike the other entries, this one is not limited to topics; AutoEmbedTopics
                ' logs a warning and skips any selected object that is not a topic.
                .SelectedObjectsTypes = {ObjectType.None}
                .SelectedObjectsSameType = False
                .OnClick = AddressOf Me.clickHandlerAutoEmbedTopics
            End With
            _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)

            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Find embedded topics and Set Embedded Variable..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerFindEmbeddedTopicsAndSetVariable
            End With
            ' Registered only when the function-code setting matches. The split, resolve and both
            ' convert entries further down use the same gate.
            If My.Settings.FunctionCode = FUNCTION_CODE Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If

            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Find and replace re-use topics..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerFindAndReplaceAutoEmbedTopics
            End With
            _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)

            ' No selection limits are set for this entry or for Update hyperlinks, because both
            ' act on IDs typed into a dialog rather than on the selection.
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Update topic text..."
                .OnClick = AddressOf Me.clickHandlerUpdateTopicText
            End With
            ' Inside the two-domain block, this entry is added for only one of the two domains.
            If MachineDomainName = "BRIVIVIO001" Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If
        End If

        ' This block runs on that one domain only. Every entry in it except Update hyperlinks is
        ' also gated on the function code.
        If MachineDomainName = "BRIVIVIO001" Then

            ' Update Hyperlink
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Update hyperlinks..."
                .OnClick = AddressOf Me.clickHandlerUpdateHyperlinks
            End With
            _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)

            'Split Topic ========================================================================
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Split Paragraphs into Embedded Topics..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerSplitTopic
            End With
            If My.Settings.FunctionCode = FUNCTION_CODE Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If

            ' Resolve Embedded Topics ========================================================================
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Resolve Embedded Topics..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerResolveEmbeddedTopics
            End With
            If My.Settings.FunctionCode = FUNCTION_CODE Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If

            ' Convert Embedded Topics to Placeholders  ========================================================================
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Convert Embedded Topics to Placeholders..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerConvertEmbeddedToPloaceholders
            End With
            If My.Settings.FunctionCode = FUNCTION_CODE Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If

            ' Convert placeholders to Embedded Topics ========================================================================
            oContextButtonArgs = New ContextMenuAddArgs
            With oContextButtonArgs
                .PluginName = "Convert Placeholders to Embedded Topics..."
                .SelectedObjectsMin = 1
                .SelectedObjectsTypes = {ObjectType.Topic}
                .SelectedObjectsSameType = True
                .OnClick = AddressOf Me.clickHandlerConvertPlaceholdersToEmbedded
            End With
            If My.Settings.FunctionCode = FUNCTION_CODE Then
                _proxy.AddPluginToObjectContextMenu(oContextButtonArgs)
            End If

        End If

        ' The caches start empty; AutoEmbedTopics fills them the first time it runs.
        ParaStyles = New Dictionary(Of Integer, String)
        CharStyles = New Dictionary(Of Integer, String)

    End Sub

    ''' <summary>
    ''' Chooses the library configuration from the event. A non-null LibraryPath gives a Jet file
    ''' library. Otherwise it gives SQL Server, built without credentials when SqlUsername is null
    ''' or empty and with the SQL username and password otherwise. The alias must match the one each
    ''' worker later passes to Login.
    ''' </summary>
    Private Function CreateLibraryConfig(ByVal libraryAlias As String, ByVal e As AuthoritEventArgs) As API.Configuration.LibraryConfigurationBase

        Dim config As API.Configuration.LibraryConfigurationBase

        ' Change code to suit your needs.
        ' Currently handles Access or SQL Server
        If Not e.LibraryPath Is Nothing Then
            config = New API.Configuration.JetLibraryConfiguration(libraryAlias, e.LibraryPath)

        ElseIf String.IsNullOrEmpty(e.SqlUsername) Then

            config = New API.Configuration.SqlServerLibraryConfiguration(libraryAlias, e.SqlServername, e.SqlDatabase)

        Else

            config = New API.Configuration.SqlServerLibraryConfiguration(libraryAlias, e.SqlServername, e.SqlDatabase, e.SqlUsername, e.SqlPassword)

        End If

        Return config

    End Function
    ' Function to display an object's summary in a UI control.
    Private Function GetObjectSummary(ByVal item As API.Dto.ObjectBrief) As String

        ' For example, a topic described as Intro with ID 101 gives 'Intro' (101).
        Return String.Format("'{0}' ({1})", item.Description, item.ObjectId)

    End Function

    ' Function to force 'a refresh event' on the object passed. Use this instead of the normal
    ' call to the RefreshObject method of the Aitextra proxy passed into this class
    Private Sub UpdateUI(ByVal ObjectID As Integer, ByVal Reason As RefreshType)

        Dim oArgs As New ObjectRefreshArgs()
        oArgs.ObjectID = ObjectID
        oArgs.Reason = Reason
        _proxy.RefreshObject(oArgs)

    End Sub

#Region "clickHandlers"
    ''' <summary>
    ''' The constructor points each menu entry at one of these wrappers, and each wrapper only
    ''' forwards sender and event args to its worker.
    ''' </summary>
    Private Sub clickHandlerSelectEmbedTopics(sender As Object, e As AuthoritEventArgs)
        SelectEmbedTopics(sender, e)
    End Sub
    Private Sub clickHandlerAutoEmbedTopics(sender As Object, e As AuthoritEventArgs)
        AutoEmbedTopics(sender, e)
    End Sub
    Private Sub clickHandlerSplitTopic(sender As Object, e As AuthoritEventArgs)
        SplitTopics(sender, e)
    End Sub
    Private Sub clickHandlerResolveEmbeddedTopics(sender As Object, e As AuthoritEventArgs)
        ResolveEmbeddedTopics(sender, e)
    End Sub
    Private Sub clickHandlerConvertEmbeddedToPloaceholders(sender As Object, e As AuthoritEventArgs)
        ConvertEmbeddedToPloaceholders(sender, e)
    End Sub
    Private Sub clickHandlerFindEmbeddedTopicsAndSetVariable(sender As Object, e As AuthoritEventArgs)
        ConvertFindEmbeddedTopicsAndSetVariable(sender, e)
    End Sub
    Private Sub clickHandlerConvertPlaceholdersToEmbedded(sender As Object, e As AuthoritEventArgs)
        ConvertPlaceholdersToEmbedded(sender, e)
    End Sub
    Private Sub clickHandlerFindAndReplaceAutoEmbedTopics(sender As Object, e As AuthoritEventArgs)
        FindAndReplaceAutoEmbedTopics(sender, e)
    End Sub
    Private Sub clickHandlerUpdateTopicText(sender As Object, e As AuthoritEventArgs)
        UpdateTopicText(sender, e)
    End Sub
    Private Sub clickHandlerUpdateHyperlinks(sender As Object, e As AuthoritEventArgs)
        UpdateHyperlinks(sender, e)
    End Sub
#End Region
#Region "Auto Embed topics"
    ''' <summary>
    ''' Embeds, into each selected topic, the topics listed in its AutoEmbedTopics assignment, using
    ''' the paragraph and append options chosen in the dialog. The steps run in a fixed order:
    ''' session, log file, plug-in check, licence, variable lookup, styles, dialog. Styles must be
    ''' loaded before the dialog opens so its style lists can be filled.
    ''' </summary>
    Private Sub AutoEmbedTopics(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        ' Every worker uses this same alias for both the configuration and the login, and the two
        ' must match.
        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            ' Applied before anything is logged, so the stored level governs the whole run.
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            ' Leaving here still passes through the Finally block, which logs out.
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            ' A log failure exits before the progress form is shown, so there is no close button
            ' to enable yet.
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            ' Cleared only after SetLogFile has chosen the log.
            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ' Each exit after the progress form is shown enables btnClose so the user can
                ' dismiss the form.
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ' The licence is rebuilt on every run from the stored key and the folder
            ' GetLicenceFolder derives from this session.
            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Auto Embed Topics...")

            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)
            Dim ThisContainerTopic As New AuthorIT.API.Dto.Topic
            Dim AutoEmedVar As New AuthorIT.API.Dto.Variable
            ' GetAutoEmedVariable fills AutoEmedVar by reference and returns False when the
            ' variable cannot be used. Its VariableId then keys the per-topic lookups below.
            If GetAutoEmedVariable(oVariableService, AutoEmedVar) = False Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is not configured correctly.")
                MsgBox("ERROR: <AutoEmbedTopics> is not configured correctly. See log for details.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If
            WriteLogDebug(2, "AutoEmbedTopics Variable ID: " & AutoEmedVar.VariableId)

            Dim AutoEmbedTopicsForm As New frmAutoEmbedTopics()
            AutoEmbedTopicsForm.FormParaStyles = New Dictionary(Of Integer, String)
            ' Styles are fetched once per plug-in instance. Later runs reuse the cached
            ' dictionaries and log a note that added or removed styles appear only after a
            ' restart.
            If ParaStyles.Count <= 0 Then
                GetStyles(oStyleService, ParaStyles, CharStyles, False)
            Else
                WriteLogDebug(1, "INFORMATION: Using cached styles. If you have added or removed styles since last running the plug-in, please close and re-open Author-it.")
            End If
            ' The form receives the shared cache dictionaries themselves, replacing the empty
            ' dictionary assigned just above.
            AutoEmbedTopicsForm.FormParaStyles = ParaStyles
            AutoEmbedTopicsForm.FormCharStyles = CharStyles
            ' The default paragraph style is read afresh on each run, even when the style cache is
            ' reused.
            DefaultParaStyle = oStyleService.GetDefaultParagraphStyle()
            WriteLogDebug(2, "Default Paragraph Style: " & DefaultParaStyle.Description & " (" & DefaultParaStyle.ObjectId & ")")

            Dim AutoEmedVarAssignment As New AuthorIT.API.Dto.VariableAssignment()
            AutoEmedVarAssignment.VariableId = AutoEmedVar.VariableId

            If AutoEmbedTopicsForm.ShowDialog() = DialogResult.OK Then

                ' Briefs are fetched for all selected IDs; any object that is not a topic is
                ' logged and skipped inside the loop.
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)

                WriteLogDebug(1, "Embed Topics in Separate Paragraphs?: " & AutoEmbedTopicsForm.chkSepParas.Checked)
                WriteLogDebug(1, "Use Style: " & AutoEmbedTopicsForm.cmbUseStyle.Text & " (" & AutoEmbedTopicsForm.cmbUseStyle.SelectedValue & ")")
                WriteLogDebug(1, "Append Topic Code?: " & AutoEmbedTopicsForm.chkAppendTopicID.Checked)
                WriteLogDebug(1, "Use Style: " & AutoEmbedTopicsForm.cmbAppendStyle.Text & " (" & AutoEmbedTopicsForm.cmbAppendStyle.SelectedValue & ")")

                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else
                        Dim NewTopics As List(Of Topics)
                        ' The list of topics to embed is looked up with the AutoEmbedTopics
                        ' variable ID. True is passed here, whereas SelectEmbedTopics passes
                        ' False.
                        NewTopics = GetAutoEmbedTopicsForContainerTopic(oObjectService, oVariableService, AutoEmedVar.VariableId, ThisObject, True)
                        ' SelectedValue on each combo box carries the chosen style's ID to
                        ' EmbedTopics, and the two check boxes switch the separate-paragraph and
                        ' append options.
                        EmbedTopics(oObjectService, oTopicService, ThisObject, NewTopics, AutoEmbedTopicsForm.chkSepParas.Checked, AutoEmbedTopicsForm.cmbUseStyle.SelectedValue, AutoEmbedTopicsForm.chkAppendTopicID.Checked, AutoEmbedTopicsForm.cmbAppendStyle.SelectedValue)
                    End If

                Next

                ' Reached only after the dialog returned OK and every selected object has been
                ' processed or skipped.
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            ' Logout runs on every path, including the early exits and errors caught above.
            oLoginService.Logout()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the re-use editor for the single selected container topic, seeded with the topics it
    ''' currently re-uses. Unlike the other workers, it neither clears the log nor shows the
    ''' progress form. The editor is shown modelessly, so this method's Finally logout runs while
    ''' the editor is still open; the editor is given the library configuration and credentials
    ''' instead.
    ''' </summary>
    Private Sub SelectEmbedTopics(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp

            Dim ThisObject As AuthorIT.API.Dto.ObjectBrief
            Dim AutoEmedVar As AuthorIT.API.Dto.Variable
            Dim SelectTopicsForReUseForm As New frmEmbedTopics()
            ' The editor gets its own auto-embed options form plus the cached styles and default
            ' style. These are empty, or Nothing, if AutoEmbedTopics has not run yet in this
            ' instance.
            SelectTopicsForReUseForm.AutoEmbedTopicsForm = New frmAutoEmbedTopics()
            SelectTopicsForReUseForm.ParaStyles = ParaStyles
            SelectTopicsForReUseForm.CharStyles = CharStyles
            SelectTopicsForReUseForm.DefaultParaStyle = DefaultParaStyle
            SelectTopicsForReUseForm.libraryConfigList = oLibraryConfig
            SelectTopicsForReUseForm.Username = e.Username
            SelectTopicsForReUseForm.Password = e.Password

            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Select Embed Topics...")


            ' First takes the single selected object. The menu entry requires exactly one
            ' selection, and First throws on an empty list, in which case the Catch reports the
            ' error.
            ThisObject = oObjectService.GetObjectBriefs(e.SelectedObjectIDs).First
            AutoEmedVar = New AuthorIT.API.Dto.Variable
            If GetAutoEmedVariable(oVariableService, AutoEmedVar) = False Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is not configured correctly.")
                MsgBox("ERROR: <AutoEmbedTopics> is not configured correctly. See log for details.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ' The form is given the container topic and variable IDs it works with, and its list
            ' starts from the topic's current re-use topics.
            With SelectTopicsForReUseForm
                .txtContainerTopic.Text = ThisObject.Description & " (" & ThisObject.ObjectId & ")"
                .ContainerTopicID = ThisObject.ObjectId
                .AutoEmbedTopicsVarID = AutoEmedVar.VariableId
                ' False is passed here, whereas AutoEmbedTopics passes True.
                .EmbedTopicsList = GetAutoEmbedTopicsForContainerTopic(oObjectService, oVariableService, AutoEmedVar.VariableId, ThisObject, False)
            End With

            ' Show returns at once, so the editor carries on independently of this method.
            SelectTopicsForReUseForm.Show()


        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region

#Region "Split Topics"
    ''' <summary>
    ''' Turns each paragraph of every selected topic into a topic of its own, reusing an existing
    ''' topic when one matches, and records the resulting IDs in the topic's AutoEmbedTopics
    ''' assignment. Before anything changes, the variable must resolve, exist exactly once by name,
    ''' and not be a variant.
    ''' </summary>
    Private Sub SplitTopics(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Split Topics...")

            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)
            Dim ThisContainerTopic As New AuthorIT.API.Dto.Topic
            Dim AutoEmedVar As New AuthorIT.API.Dto.Variable
            If GetAutoEmedVariable(oVariableService, AutoEmedVar) = False Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is not configured correctly.")
                MsgBox("ERROR: <AutoEmbedTopics> is not configured correctly. See log for details.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ' A second check by name: zero variables named AutoEmbedTopics, or more than one,
            ' stops the run.
            If oVariableService.SearchByName("AutoEmbedTopics", False).Count <> 1 Then
                WriteLogDebug(1, "ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library.")
                MsgBox("ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ' A variant variable stops the run before any topic is split.
            If AutoEmedVar.IsVariantCriteria Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.")
                MsgBox("ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If
            WriteLogDebug(2, "AutoEmbedTopics Variable ID: " & AutoEmedVar.VariableId)

            DefaultParaStyle = oStyleService.GetDefaultParagraphStyle()
            WriteLogDebug(2, "Default Paragraph Style: " & DefaultParaStyle.Description & " (" & DefaultParaStyle.ObjectId & ")")

            ' One assignment object is reused for every topic; only ObjectId and Value change on
            ' each pass.
            Dim AssignAutoEmedVar As New AuthorIT.API.Dto.VariableAssignment()
            AssignAutoEmedVar.VariableId = AutoEmedVar.VariableId

            ' The flags are added together into one message-box style, and only a Yes answer goes
            ' on to split topics.
            If MsgBox("Split paras in topics into individual topics and set <AutoEmbedTopics> variable?", vbCritical + vbYesNo + vbQuestion, sysvars.APP_NAME) = MsgBoxResult.Yes Then
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                ' GoSplitTopic catches its own errors, so a failure on one topic does not stop the
                ' others.
                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else

                        'Check if the paragraph has an <AutoEmbedTopics> variable assigned to it.
                        If oVariableService.GetAssignments(ThisObject.ObjectId).Any(Function(x) x.VariableId = AutoEmedVar.VariableId) Then
                            ' Topics that already carry the variable are skipped, so running the
                            ' command again never re-splits a topic that was already split.
                            WriteLogDebug(1, "WARNING: Object already has " & AutoEmedVar.Value & " variable assigned to it. Not processing object: " & ThisObject.ObjectId)
                        Else

                            WriteLogDebug(1, "Processing Topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")
                            Dim TopicsToEmbed As String = ""
                            ' GoSplitTopic fills TopicsToEmbed by reference with the new or reused
                            ' topic IDs, comma-separated in paragraph order.
                            GoSplitTopic(oObjectService, oTopicService, ThisObject, DefaultParaStyle.ObjectId, TopicsToEmbed)

                            'Set AutoEmbedTopics List of Topics
                            WriteLogDebug(1, "Topics to Embed: " & TopicsToEmbed)
                            ' The value is assigned even if GoSplitTopic failed part way; it then
                            ' holds the IDs gathered before the error, or an empty string.
                            AssignAutoEmedVar.ObjectId = ThisObject.ObjectId
                            AssignAutoEmedVar.Value = TopicsToEmbed
                            oVariableService.Assign(AssignAutoEmedVar)

                        End If
                    End If
                Next

                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
    ''' <summary>
    ''' Splits one topic by paragraph. Each p element with non-empty text is matched by
    ''' FindExistingTopic. A result above zero is reused; otherwise a new topic is created with that
    ''' paragraph wrapped in a Text element, and the first 250 characters become its description and
    ''' headings. The source topic is not changed. For a paragraph A that matches topic 101, an
    ''' empty paragraph, and a paragraph B that becomes new topic 205, NewTopics ends as "101,205".
    ''' </summary>
    Public Sub GoSplitTopic(ByVal objectService As ObjectCommon, topicService As Topic, ByRef ThisTopicObject As API.Dto.ObjectBrief, ByVal DefParaStyle As Integer, ByRef NewTopics As String)
        Dim TopicText As String
        Try
            Dim NewTopicID As Integer

            TopicText = topicService.GetTopicTextXml(ThisTopicObject.ObjectId)
            topicService.Get(ThisTopicObject.ObjectId)

            ' Reset only after the XML has been read, so if GetTopicTextXml fails the caller's
            ' value is left as it was.
            NewTopics = ""
            WriteLogDebug(3, TopicText)
            Dim xDoc As New XmlDocument()
            Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
            ProcessFiles.LoadXMLstring(TopicText, xDoc, npMgr)
            ' //p selects every p element at any depth, not only top-level paragraphs.
            Dim SearchText As String = "//p"
            Dim oNodes As XmlNodeList = xDoc.SelectNodes(SearchText, npMgr)
            For Each ChildNode As XmlNode In oNodes
                ' Mid is 1-based and returns the whole string when it is shorter than the
                ' requested length.
                Dim TopicDescription As String = Mid(ChildNode.InnerText, 1, SPLIT_TOPIC_DESC_LENGTH)
                ' Paragraphs with no text get no topic and add no ID to the list.
                If TopicDescription <> "" Then
                    ' The library search uses the truncated description, but the match test inside
                    ' compares the full paragraph text.
                    Dim ExistingTopic As Integer = FindExistingTopic(objectService, topicService, TopicDescription, ChildNode.InnerText)
                    WriteLogDebug(2, "Found Matching Topic: " & ExistingTopic)
                    If ExistingTopic > 0 Then
                        NewTopicID = ExistingTopic
                        WriteLogDebug(1, "Re-using Matching Topic: " & ExistingTopic)
                    Else
                        ' Create new topic
                        WriteLogDebug(3, "Para: " & ChildNode.OuterXml)
                        Dim NewTopicString As String
                        ' The paragraph's full markup, attributes included, becomes the entire
                        ' body of the new topic.
                        NewTopicString = "<Text>" & ChildNode.OuterXml & "</Text>"
                        WriteLogDebug(3, "New Topic: " & NewTopicString)
                        Dim NewTopic As New AuthorIT.API.Dto.Topic
                        NewTopic.Description = TopicDescription
                        NewTopic.PrintHeading = TopicDescription
                        NewTopic.WebHeading = TopicDescription
                        NewTopic.HelpHeading = TopicDescription

                        ' Create returns the stored topic, and its ObjectId is needed to save the
                        ' text.
                        NewTopic = topicService.Create(NewTopic)
                        topicService.SaveTopicTextFromXml(NewTopic.ObjectId, NewTopicString)
                        WriteLogDebug(1, "Topic Created: " & NewTopic.ObjectId)

                        NewTopicID = NewTopic.ObjectId
                    End If

                    ' The Integer ID is converted to text implicitly as it is appended, with a
                    ' comma before every ID but the first.
                    If NewTopics = "" Then
                        NewTopics = NewTopicID
                    Else
                        NewTopics = NewTopics & "," & NewTopicID
                    End If
                End If

            Next
            WriteLogDebug(1, "    Topic saved.")
        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            WriteLogDebug(1, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Collects the id of every tref element in one topic's XML, in document order, into a
    ''' comma-separated string returned through EmbeddedTopics. Duplicates are kept, so a topic that
    ''' embeds 12, 7 and then 12 again yields "12,7,12". A topic with no tref yields an empty
    ''' string. Errors are shown and logged rather than raised.
    ''' </summary>
    Public Sub GoGetEmbeddedToipcs(ByVal topicService As Topic, ByRef ThisTopicObject As API.Dto.ObjectBrief, ByRef EmbeddedTopics As String)
        Dim TopicText As String
        Try
            TopicText = topicService.GetTopicTextXml(ThisTopicObject.ObjectId)
            EmbeddedTopics = ""
            WriteLogDebug(3, TopicText)
            Dim xDoc As New XmlDocument()
            Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
            ProcessFiles.LoadXMLstring(TopicText, xDoc, npMgr)
            Dim SearchText As String = "//tref"
            Dim oNodes As XmlNodeList = xDoc.SelectNodes(SearchText, npMgr)
            Dim EmbeddedTopicsList As New List(Of String)
            If Not oNodes Is Nothing Then
                WriteLogDebug(2, "Number of embedded topics: " & oNodes.Count)
                For Each TopicNode As XmlNode In oNodes

                    'Get Embedded Topic ID
                    Dim EmbeddedTopicID As Integer
                    ' A non-numeric id throws. The Catch leaves EmbeddedTopics as the empty string
                    ' set above, so the caller skips the assignment.
                    EmbeddedTopicID = TopicNode.Attributes("id").Value
                    EmbeddedTopicsList.Add(EmbeddedTopicID)
                Next
            End If
            EmbeddedTopics = String.Join(",", EmbeddedTopicsList)
        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            WriteLogDebug(1, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the ID of the first topic found by a search on type Topic and the trimmed TopicDesc
    ''' whose whole text, after CleanText, equals the cleaned InnerText, or -1 if none matches.
    ''' Candidates are compared in ascending description order, and the loop stops at the first
    ''' equal one. Because CleanText drops spaces and some punctuation and uppercases, "Save the
    ''' file." and "save the file" count as the same text.
    ''' </summary>
    Public Function FindExistingTopic(ByVal objectService As ObjectCommon, ByVal topicService As Topic, ByVal TopicDesc As String, ByVal InnerText As String) As Integer
        Dim ExistingTopicID As Integer = -1

        Dim SearchCriteria As New List(Of API.Dto.ObjectSearchCriteria)
        TopicDesc = Trim(TopicDesc)
        WriteLogDebug(3, "Find Text: " & TopicDesc)

        ' Set Object Type Criteria
        Dim otypeCriteria As New API.Dto.ObjectSearchCriteria
        otypeCriteria.Field = API.Dto.ObjectSearchField.Type
        ' The type criterion is passed as the name of the enum value.
        otypeCriteria.Value = API.Dto.ObjectType.Topic.ToString
        SearchCriteria.Add(otypeCriteria)

        ' Set Object Description Criteria
        Dim odescCriteria As New API.Dto.ObjectSearchCriteria
        odescCriteria.Field = API.Dto.ObjectSearchField.Description
        odescCriteria.Value = TopicDesc
        SearchCriteria.Add(odescCriteria)

        ' Call the search by passing in the criteria and sort order.
        Dim oResults As List(Of API.Dto.ObjectBrief) = objectService.Search(SearchCriteria, API.Dto.ObjectListSort.Description, API.Dto.SortDirection.Ascending)


        Dim xDoc As New XmlDocument()
        Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
        Dim sSearchText As String
        Dim TopicText As String
        ' The paragraph text is cleaned once, before the loop over candidates.
        sSearchText = CleanText(InnerText)
        WriteLogDebug(3, "Topic Text: " & sSearchText)

        For Each TopicBrief As API.Dto.ObjectBrief In oResults
            TopicText = topicService.GetTopicTextXml(TopicBrief.ObjectId)
            ProcessFiles.LoadXMLstring(TopicText, xDoc, npMgr)
            Dim FoundTopicText As String
            ' xDoc.InnerText covers the whole candidate topic, so a topic with extra paragraphs
            ' never equals a single paragraph.
            FoundTopicText = CleanText(xDoc.InnerText)
            WriteLogDebug(3, "Found Topic Text: " & FoundTopicText)
            ' StrComp returns 0 for equal strings; the first equal candidate wins and ends the
            ' loop.
            If StrComp(FoundTopicText, sSearchText) = 0 Then
                'Match
                ExistingTopicID = TopicBrief.ObjectId
                Exit For
            End If

        Next

        Return ExistingTopicID
    End Function
    ''' <summary>
    ''' Normalises text for comparison. It removes spaces, commas, full stops, hyphens, colons and
    ''' semicolons, turns &amp; into "and", removes two further character sequences, and then
    ''' uppercases the result. For example, "Tom &amp; Jerry, Inc." becomes "TOMANDJERRYINC". Only
    ''' the space character is removed, so tabs and line breaks remain and still affect matches.
    ''' </summary>
    Public Function CleanText(ByVal OriginalText As String) As String
        Dim NewText As String
        NewText = Replace(OriginalText, " ", "")
        NewText = Replace(NewText, ",", "")
        NewText = Replace(NewText, ".", "")
        NewText = Replace(NewText, "-", "")
        NewText = Replace(NewText, ":", "")
        NewText = Replace(NewText, ";", "")
        ' Runs after spaces are removed, so the inserted word joins straight onto its neighbours,
        ' as in TOMANDJERRY.
        NewText = Replace(NewText, "&", "and")
        NewText = Replace(NewText, "-", "")
        NewText = Replace(NewText, "â€""", "")
        NewText = Replace(NewText, "â€™", "")
        NewText = UCase(NewText)
        Return NewText
    End Function
#End Region
#Region "Convert Placeholders to Embedded"
    ''' <summary>
    ''' Rewrites [[e:ID]] placeholders in each selected topic as tref elements, which is the reverse
    ''' of ConvertEmbeddedToPloaceholders. The count of saved topics is passed through
    ''' GoConvertPlaceholdersToEmbedded by reference and shown at the end.
    ''' </summary>
    Private Sub ConvertPlaceholdersToEmbedded(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Resolve Embedded Topics...")
            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)
            Dim ThisTopicObject As New AuthorIT.API.Dto.Topic

            DefaultParaStyle = oStyleService.GetDefaultParagraphStyle()
            Dim UpdatedTopics As Integer = 0
            ' A plain Yes/No prompt; any answer other than Yes leaves every topic unchanged.
            If MsgBox("Convert placeholders to embedded topics?", vbYesNo, sysvars.APP_NAME) = vbYes Then
                WriteLogDebug(3, "Getting selected objects....")
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                WriteLogDebug(3, "Processing objects....")

                ' Each topic is handled in turn, and GoConvertPlaceholdersToEmbedded catches its
                ' own errors, so one failure does not stop the rest.
                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    WriteLogDebug(3, "Is object a topic?")
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else

                        WriteLogDebug(1, "Processing Topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")

                        'Update Topics
                        GoConvertPlaceholdersToEmbedded(oObjectService, oTopicService, ThisObject, DefaultParaStyle.ObjectId, UpdatedTopics)

                    End If
                Next

                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Number of Topics Updated: " & UpdatedTopics)
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished.  " & UpdatedTopics & " topics updated.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region
#Region "Convert Embedded to Ploaceholders"
    ''' <summary>
    ''' Replaces each tref element in the selected topics' XML with its [[e:ID]] text placeholder,
    ''' saves the topics, and reports how many were saved.
    ''' </summary>
    Private Sub ConvertEmbeddedToPloaceholders(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Resolve Embedded Topics...")
            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)
            Dim ThisTopicObject As New AuthorIT.API.Dto.Topic

            DefaultParaStyle = oStyleService.GetDefaultParagraphStyle()
            Dim UpdatedTopics As Integer = 0
            ' Only Yes proceeds. Running this command and then ConvertPlaceholdersToEmbedded is
            ' meant to take tref elements to text form and back again.
            If MsgBox("Convert embedded topics to use placeholders instead?", vbYesNo, sysvars.APP_NAME) = vbYes Then
                WriteLogDebug(3, "Getting selected objects....")
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                WriteLogDebug(3, "Processing objects....")

                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    WriteLogDebug(3, "Is object a topic?")
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else

                        WriteLogDebug(1, "Processing Topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")


                        'Update Topics
                        GoConvertEmbeddedToPlaceholders(oObjectService, oTopicService, ThisObject, DefaultParaStyle.ObjectId, UpdatedTopics)


                    End If
                Next
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Number of Topics Updated: " & UpdatedTopics)
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished.  " & UpdatedTopics & " topics updated.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region

#Region "find embed topics and set variable"
    ''' <summary>
    ''' Builds each selected topic's AutoEmbedTopics assignment from the tref elements it already
    ''' contains. Before any topic is touched, the variable must resolve, exist exactly once by
    ''' name, and not be a variant.
    ''' </summary>
    Private Sub ConvertFindEmbeddedTopicsAndSetVariable(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting ConvertFindEmbeddedTopicsAndSetVariable...")
            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)

            Dim ThisTopicObject As New AuthorIT.API.Dto.Topic

            Dim AutoEmedVar As New AuthorIT.API.Dto.Variable
            If GetAutoEmedVariable(oVariableService, AutoEmedVar) = False Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is not configured correctly.")
                MsgBox("ERROR: <AutoEmbedTopics> is not configured correctly. See log for details.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If
            ' Zero variables with this name, or more than one, stops the run, as it does in
            ' SplitTopics.
            If oVariableService.SearchByName("AutoEmbedTopics", False).Count <> 1 Then
                WriteLogDebug(1, "ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library.")
                MsgBox("ERROR: The Auto Embed Topics variable, <AutoEmbedTopics>, is not set up in the Library.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            If AutoEmedVar.IsVariantCriteria Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.")
                MsgBox("ERROR: <AutoEmbedTopics> is a variant variable, which cannot be used.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If
            WriteLogDebug(2, "AutoEmbedTopics Variable ID: " & AutoEmedVar.VariableId)
            ' One assignment object is reused for every topic, with ObjectId and Value reset on
            ' each pass.
            Dim AutoEmedVarAssignment As New AuthorIT.API.Dto.VariableAssignment
            AutoEmedVarAssignment.VariableId = AutoEmedVar.VariableId

            If MsgBox("Find embedded topics and set <AutoEmbedTopics> variable?", vbCritical + vbYesNo + vbQuestion, sysvars.APP_NAME) = MsgBoxResult.Yes Then

                ' Each topic is scanned on its own; a failed scan is reported inside
                ' GoGetEmbeddedToipcs and the loop moves on.
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else

                        WriteLogDebug(1, "Processing Topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")

                        Dim TopicsToEmbed As String = ""
                        GoGetEmbeddedToipcs(oTopicService, ThisObject, TopicsToEmbed)
                        WriteLogDebug(1, "Topics to Embed: " & TopicsToEmbed)
                        'Set AutoEmbedTopics List of Topics
                        If TopicsToEmbed.Trim <> "" Then
                            AutoEmedVarAssignment.ObjectId = ThisObject.ObjectId
                            AutoEmedVarAssignment.Value = TopicsToEmbed.Trim
                            oVariableService.Assign(AutoEmedVarAssignment)
                        End If

                    End If
                Next

                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region
#Region "Resolve embed topics"
    ''' <summary>
    ''' After a confirmation, replaces each embedded topic in the selected topics with a copy of
    ''' that topic's paragraphs, then reports how many topics were saved.
    ''' </summary>
    Private Sub ResolveEmbeddedTopics(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()
            Dim oStyleService As AuthorIT.API.Services.Style = oContext.GetServiceInstance(Of AuthorIT.API.Services.Style)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Resolve Embedded Topics...")
            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)
            Dim ThisTopicObject As New AuthorIT.API.Dto.Topic

            ' The default style is logged and passed on to each per-topic call as DefParaStyle.
            DefaultParaStyle = oStyleService.GetDefaultParagraphStyle()
            WriteLogDebug(2, "Default Paragraph Style: " & DefaultParaStyle.Description & " (" & DefaultParaStyle.ObjectId & ")")
            Dim TopicsUpdated As Integer = 0
            ' Only Yes proceeds; the prompt warns that embedded references are about to be
            ' replaced by their text.
            If MsgBox("Resolve embedded topics? That is, replace embedded topics with actual text from the embedded topics?", vbCritical + vbYesNo + vbQuestion, sysvars.APP_NAME) = MsgBoxResult.Yes Then
                WriteLogDebug(3, "Getting selected objects....")
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                WriteLogDebug(3, "Processing objects....")
                ' GoResolveEmbeddedTopics catches its own errors, so a failure on one topic is
                ' shown and the loop carries on.
                For Each ThisObject As API.Dto.ObjectBrief In oObjects
                    WriteLogDebug(3, "Is object a topic?")
                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.ObjectId)
                    Else

                        WriteLogDebug(1, "Processing Topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")

                        'Update Topics
                        GoResolveEmbeddedTopics(oObjectService, oTopicService, ThisObject, DefaultParaStyle.ObjectId, TopicsUpdated)

                    End If
                Next

                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "Number of Topics Updated: " & TopicsUpdated)
                WriteLogDebug(1, "Finished.")
                MsgBox("Finished.  " & TopicsUpdated & " topics updated.", MsgBoxStyle.OkOnly, sysvars.APP_NAME)
            Else
                ProgressForm.btnClose.Enabled = True
                WriteLogDebug(1, "No topics updated.")
            End If

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub

    ''' <summary>
    ''' Finds every placeholder with a lazy pattern, so "[[e:1]] and [[e:2]]" yields two matches
    ''' rather than one that spans both. The topic is saved, and TopicCount raised by one, only when
    ''' at least one placeholder matched. The rewritten raw text is saved as it is, so each tref
    ''' lands exactly where its placeholder was.
    ''' </summary>
    Public Sub GoConvertPlaceholdersToEmbedded(ByVal objectService As ObjectCommon, ByVal topicService As Topic, ByRef ThisTopicObject As API.Dto.ObjectBrief, ByVal DefParaStyle As Integer, ByRef TopicCount As Integer)
        Dim TopicText As String
        Try

            TopicText = topicService.GetTopicTextXml(ThisTopicObject.ObjectId)
            topicService.Get(ThisTopicObject.ObjectId)
            WriteLogDebug(3, TopicText)

            'Check for Embedded Topic Placeholders
            Dim OldTopicHasEmbedTopic As Boolean
            Dim PlaceholderRegexString As String
            ' With the constants, this builds \[\[e:(.*?)\]\], and group 1 captures the topic ID.
            PlaceholderRegexString = EMBED_PLACEHOLDER_STRAT_REGEX & "(.*?)" & EMBED_PLACEHOLDER_END_REGEX
            WriteLogDebug(3, "Pattern String: " & PlaceholderRegexString)
            ' The matches come from the text as first read, and later replacements in the loop do
            ' not change this collection.
            Dim Matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(TopicText, PlaceholderRegexString, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            WriteLogDebug(3, "Number of matches: " & Matches.Count)
            Dim EmbeddedTopicID As Integer
            For Each Match As System.Text.RegularExpressions.Match In Matches
                ' Group 1 is converted to Integer; text such as "abc" throws, and the Catch then
                ' leaves this topic unsaved.
                EmbeddedTopicID = Match.Groups(1).Value
                WriteLogDebug(2, "    Embedded Topic: " & EmbeddedTopicID)
                ' The matched placeholder, in whatever case, is replaced everywhere in the text,
                ' so "[[e:42]]" becomes <tref id="42" />. When the same placeholder appears more
                ' than once, all its copies go on its first match, and later matches find nothing
                ' left to replace.
                TopicText = TopicText.Replace(Match.Value, "<tref id=""" & EmbeddedTopicID & """ />")
                OldTopicHasEmbedTopic = True

            Next

            If OldTopicHasEmbedTopic Then
                WriteLogDebug(1, "Updating topic")
                topicService.SaveTopicTextFromXml(ThisTopicObject.ObjectId, TopicText)
                WriteLogDebug(1, "    Topic saved.")
                ' Raised at most once per topic, however many placeholders it held.
                TopicCount = TopicCount + 1
            Else
                WriteLogDebug(1, "No Changes to topic - Not Saving.")
            End If


        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            WriteLogDebug(1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the tref IDs from the parsed XML but edits the raw XML string, replacing the exact
    ''' text &lt;tref id="ID" /&gt; with [[e:ID]]. Only tref elements written in exactly that form
    ''' are changed. A tref whose id is not numeric throws, and the Catch leaves that topic unsaved.
    ''' </summary>
    Public Sub GoConvertEmbeddedToPlaceholders(ByVal objectService As ObjectCommon, ByVal topicService As Topic, ByRef ThisTopicObject As API.Dto.ObjectBrief, ByVal DefParaStyle As Integer, ByRef TopicCount As Integer)
        Dim TopicText As String
        Try

            TopicText = topicService.GetTopicTextXml(ThisTopicObject.ObjectId)
            topicService.Get(ThisTopicObject.ObjectId)
            WriteLogDebug(3, TopicText)
            Dim xDoc As New XmlDocument()
            Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
            ProcessFiles.LoadXMLstring(TopicText, xDoc, npMgr)
            Dim SearchText As String = "//tref"
            Dim oNodes As XmlNodeList = xDoc.SelectNodes(SearchText, npMgr)
            WriteLogDebug(2, "Number of embedded topics: " & oNodes.Count)
            Dim OldTopicHasEmbedTopic As Boolean = False
            For Each ThisNode As XmlNode In oNodes
                WriteLogDebug(2, "========================")

                WriteLogDebug(2, "Number of nodes in para: " & ThisNode.ParentNode.ChildNodes.Count)

                'Get Embedded Topic ID
                Dim EmbeddedTopicID As Integer
                EmbeddedTopicID = ThisNode.Attributes("id").Value
                WriteLogDebug(3, "Embedded Topic ID: " & EmbeddedTopicID)
                ' If the same ID occurs twice, the first pass replaces every copy and the later
                ' pass finds nothing left to replace.
                TopicText = TopicText.Replace("<tref id=""" & EmbeddedTopicID & """ />", EMBED_PLACEHOLDER_STRAT & EmbeddedTopicID & EMBED_PLACEHOLDER_END)
                OldTopicHasEmbedTopic = True

            Next

            If OldTopicHasEmbedTopic Then
                WriteLogDebug(1, "Updating topic")
                topicService.SaveTopicTextFromXml(ThisTopicObject.ObjectId, TopicText)
                WriteLogDebug(1, "    Topic saved.")
                TopicCount = TopicCount + 1
            Else
                WriteLogDebug(1, "No Changes to topic - Not Saving.")
            End If


        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            WriteLogDebug(1, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inlines embedded topics. For each tref it loads the referenced topic's XML, imports that
    ''' document's first node into this topic's document, and moves the node's child paragraphs in
    ''' front of the paragraph holding the tref. Every insert and removal goes through
    ''' xDoc.FirstChild, so the tref's parent must be a direct child of this document's first node.
    ''' The result is saved from xDoc.InnerXml, and TopicCount rises by one for each topic saved.
    ''' </summary>
    Public Sub GoResolveEmbeddedTopics(ByVal objectService As ObjectCommon, ByVal topicService As Topic, ByRef ThisTopicObject As API.Dto.ObjectBrief, ByVal DefParaStyle As Integer, ByRef TopicCount As Integer)
        Dim TopicText As String
        Try

            TopicText = topicService.GetTopicTextXml(ThisTopicObject.ObjectId)
            topicService.Get(ThisTopicObject.ObjectId)
            WriteLogDebug(3, TopicText)
            Dim xDoc As New XmlDocument()
            Dim npMgr As XmlNamespaceManager = New XmlNamespaceManager(xDoc.NameTable)
            ProcessFiles.LoadXMLstring(TopicText, xDoc, npMgr)
            Dim SearchText As String = "//tref"
            Dim oNodes As XmlNodeList = xDoc.SelectNodes(SearchText, npMgr)
            WriteLogDebug(2, "Number of embedded topics: " & oNodes.Count)
            Dim OldTopicHasEmbedTopic As Boolean = False
            For Each ThisNode As XmlNode In oNodes
                WriteLogDebug(2, "========================")

                WriteLogDebug(2, "Number of nodes in para: " & ThisNode.ParentNode.ChildNodes.Count)

                'Get Embedded Topic
                Dim EmbeddedTopicText As String
                ' The id attribute's text is passed straight to GetTopicTextXml as the topic ID.
                EmbeddedTopicText = topicService.GetTopicTextXml(ThisNode.Attributes("id").Value)
                WriteLogDebug(3, "Embedded Topic XML: " & EmbeddedTopicText)
                Dim XEDoc As New XmlDocument()
                Dim npMgr2 As XmlNamespaceManager = New XmlNamespaceManager(XEDoc.NameTable)
                ProcessFiles.LoadXMLstring(EmbeddedTopicText, XEDoc, npMgr2)
                WriteLogDebug(2, "ETopic Nodes: " & XEDoc.ChildNodes.Count)

                'Insert Embedded Topic Ahead of current Node/Para
                Dim ImportNode As XmlNode
                Const TopicIDAttName As String = "id"
                Dim TextNodeParent As XmlNode
                TextNodeParent = ThisNode.ParentNode
                Dim ParentParaStyle As String
                ' The containing paragraph's id attribute is kept so it can be copied onto the
                ' last inserted paragraph when the tref filled the whole paragraph.
                ParentParaStyle = TextNodeParent.Attributes(TopicIDAttName).Value
                WriteLogDebug(2, "Embedded Para Style: " & ParentParaStyle)
                WriteLogDebug(2, "Embedded Topic: " & ThisNode.Attributes(TopicIDAttName).Value)
                WriteLogDebug(3, "TextNode.ParentNode.OuterXml: " & ThisNode.ParentNode.OuterXml)
                WriteLogDebug(3, "odoc.OuterXml: " & xDoc.OuterXml)
                WriteLogDebug(2, "Before Resolved XML: " & xDoc.OuterXml)
                ' A deep import copies the embedded topic's first node and all its descendants
                ' into xDoc so they can be inserted here. Only the node's children are ever added,
                ' never the node itself.
                ImportNode = xDoc.ImportNode(XEDoc.FirstChild, True)
                WriteLogDebug(3, "Import XML: " & ImportNode.OuterXml)
                WriteLogDebug(3, "oDoc.FirstChild.Name: " & xDoc.FirstChild.Name)
                WriteLogDebug(3, "TextNodeParent.Name: " & TextNodeParent.Name)

                ' A single child means the tref is the paragraph's entire content, so the
                ' paragraph is replaced outright. Otherwise the tref is taken out, and the rest of
                ' the paragraph stays after the inserted paragraphs.
                If ThisNode.ParentNode.ChildNodes.Count = 1 Then

                    ' This is the index of the last child; an embedded topic with three paragraphs
                    ' gives 2, so the loop runs for 0, 1 and 2.
                    Dim NumChildNodes As Integer = ImportNode.ChildNodes.Count - 1

                    For Paras As Integer = 0 To NumChildNodes
                        If Paras = NumChildNodes Then
                            WriteLogDebug(2, "Set last para style.")
                            ' InsertBefore moves ChildNodes(0) out of ImportNode, so index 0
                            ' always holds the next paragraph, and on the final pass it holds the
                            ' last one, which then takes the replaced paragraph's id value.
                            ImportNode.ChildNodes(0).Attributes(TopicIDAttName).Value = ParentParaStyle
                        End If
                        WriteLogDebug(2, "ImportNode.ChildNodes.Count: " & ImportNode.ChildNodes.Count)
                        WriteLogDebug(2, "Para Node: " & ImportNode.ChildNodes(0).OuterXml)
                        ' Each paragraph goes immediately before TextNodeParent, so the embedded
                        ' topic's paragraph order is preserved.
                        xDoc.FirstChild.InsertBefore(ImportNode.ChildNodes(0), TextNodeParent)
                        WriteLogDebug(2, "   After Insert XML: " & xDoc.OuterXml)
                    Next

                    ' Removed only after all the inserts, because it is the anchor they are placed
                    ' before.
                    xDoc.FirstChild.RemoveChild(ThisNode.ParentNode)
                    WriteLogDebug(2, "       Resolved XML: " & xDoc.OuterXml)
                    OldTopicHasEmbedTopic = True

                Else
                    WriteLogDebug(3, "non full para")
                    ' The tref is removed first, and TextNodeParent stays in the document as the
                    ' anchor for the inserts.
                    ThisNode.ParentNode.RemoveChild(ThisNode)
                    Dim NumChildNodes As Integer = ImportNode.ChildNodes.Count - 1
                    For Paras As Integer = 0 To NumChildNodes
                        WriteLogDebug(2, "ImportNode.ChildNodes.Count: " & ImportNode.ChildNodes.Count)
                        WriteLogDebug(2, "Para Node: " & ImportNode.ChildNodes(0).OuterXml)
                        xDoc.FirstChild.InsertBefore(ImportNode.ChildNodes(0), TextNodeParent)
                        WriteLogDebug(2, "   After Insert XML: " & xDoc.OuterXml)
                    Next
                    WriteLogDebug(2, "   After Replace XML: " & xDoc.OuterXml)
                    OldTopicHasEmbedTopic = True
                End If

            Next

            If OldTopicHasEmbedTopic Then
                WriteLogDebug(1, "Updating topic")
                ' InnerXml serialises the whole modified document, and that replaces the topic's
                ' text.
                topicService.SaveTopicTextFromXml(ThisTopicObject.ObjectId, xDoc.InnerXml)
                TopicCount = TopicCount + 1
            Else
                WriteLogDebug(1, "No Changes to topic - Not Saving.")
            End If
            WriteLogDebug(1, "    Topic saved.")
        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
            WriteLogDebug(1, ex.Message)
        End Try
    End Sub
#End Region

#Region "Find And Replace auto embed topics"
    ''' <summary>
    ''' Edits the AutoEmbedTopics lists of the selected topics using find/replace pairs typed one
    ''' per line in a dialog. A line with one field becomes a pair with an empty replacement, a line
    ''' with two fields becomes a find/replace pair, and any other line is logged and ignored. For
    ''' each topic that has the assignment, ReplaceReuseTopics works out the new value, and the
    ''' assignment is written only when that call returns True.
    ''' </summary>
    Private Sub FindAndReplaceAutoEmbedTopics(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            ' No style service is needed, because this command only reads and writes variable
            ' assignments.
            Dim oLibraryService As API.Services.Library = oContext.GetServiceInstance(Of API.Services.Library)()
            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oVariableService As Variable = oContext.GetServiceInstance(Of AuthorIT.API.Services.Variable)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Find and Replace Re-use Topics...")

            Dim AutoEmedVar As New AuthorIT.API.Dto.Variable
            If GetAutoEmedVariable(oVariableService, AutoEmedVar) = False Then
                WriteLogDebug(1, "ERROR: <AutoEmbedTopics> is not configured correctly.")
                MsgBox("ERROR: <AutoEmbedTopics> is not configured correctly. See log for details.", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            WriteLogDebug(2, "Embed Topic Variable: " & AutoEmedVar.DisplayName & " (" & AutoEmedVar.Name & " - " & AutoEmedVar.VariableId & ")")

            Dim FindAndReplaceTextBoxForm As New frmFindAndReplaceAutoEmbedTopics()
            ' The dialog's variable lookups are created empty and then filled by
            ' GetLibraryVariables, which needs its two name dictionaries to be empty.
            FindAndReplaceTextBoxForm.LibraryVariables = New Dictionary(Of Integer, Dto.Variable)
            FindAndReplaceTextBoxForm.LibraryVariablesList = New Dictionary(Of Integer, String)
            FindAndReplaceTextBoxForm.LibraryVariablesExlFileObjectsList = New Dictionary(Of Integer, String)
            FindAndReplaceTextBoxForm.ListOfValues = New List(Of String)
            GetLibraryVariables(oVariableService, FindAndReplaceTextBoxForm.LibraryVariables, FindAndReplaceTextBoxForm.LibraryVariablesList, FindAndReplaceTextBoxForm.LibraryVariablesExlFileObjectsList)

            If FindAndReplaceTextBoxForm.ShowDialog() = DialogResult.OK Then

                'Set up Find And replace pairs
                Dim rows() As String = FindAndReplaceTextBoxForm.txtReplaceObjects.Text.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                Dim FindReplacePairs As New List(Of FindReplacePair)
                For Each row In rows
                    ' Fields on a row are separated by the same delimiter that the AutoEmbedTopics
                    ' value uses.
                    Dim Line() As String = row.Split(AUTO_EMBED_TOPICS_VAR_VALUE_DELIMITER)
                    If Line.Count = 1 Then
                        Dim NewFindReplace As New FindReplacePair
                        NewFindReplace.FindText = Line(0)
                        NewFindReplace.ReplaceText = ""
                        FindReplacePairs.Add(NewFindReplace)
                    ElseIf Line.Count = 2 Then
                        Dim NewFindReplace As New FindReplacePair
                        NewFindReplace.FindText = Line(0)
                        NewFindReplace.ReplaceText = Line(1)
                        FindReplacePairs.Add(NewFindReplace)
                    Else
                        WriteLogDebug(1, "WARNING: Invalid line: " & row)
                    End If
                Next
                WriteLogDebug(1, "Find and Replace Items:")
                For Each ThisFindReplace In FindReplacePairs
                    WriteLogDebug(1, "    " & ThisFindReplace.FindText & " -> " & ThisFindReplace.ReplaceText)
                Next

                ' Objects are fetched only after the pairs have been parsed and logged, so the log
                ' shows the pairs even when no topic qualifies.
                Dim oObjects As IList(Of AuthorIT.API.Dto.ObjectBrief) = oObjectService.GetObjectBriefs(e.SelectedObjectIDs)
                Dim AssignAutoEmedVar As AuthorIT.API.Dto.VariableAssignment
                For Each ThisObject As API.Dto.ObjectBrief In oObjects

                    If ThisObject.ObjectType <> API.Dto.ObjectType.Topic Then
                        WriteLogDebug(1, "WARNING: Object is not a topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")
                        Continue For
                    End If

                    WriteLogDebug(1, "Checking topic: " & ThisObject.Description & " (" & ThisObject.ObjectId & ")")

                    'Check if the paragraph has an <AutoEmbedTopics> variable assigned to it.
                    AssignAutoEmedVar = New AuthorIT.API.Dto.VariableAssignment()
                    AssignAutoEmedVar.ObjectId = ThisObject.ObjectId
                    AssignAutoEmedVar.VariableId = AutoEmedVar.VariableId
                    ' Topics without the assignment are only logged, and their variables are never
                    ' read or written.
                    If oVariableService.CheckAssignmentExists(AssignAutoEmedVar) Then
                        Dim ThisVar As AuthorIT.API.Dto.VariableAssignment
                        Dim NewTopicValue As String = ""

                        ' Get existing Topic Value
                        ThisVar = oVariableService.GetAssignmentByName(ThisObject.ObjectId, "AutoEmbedTopics")

                        ' The Boolean result alone decides whether the assignment is rewritten
                        ' with NewTopicValue.
                        Dim NewValueRequiresUpdating As Boolean = ReplaceReuseTopics(ThisVar.Value, FindReplacePairs, NewTopicValue)
                        WriteLogDebug(2, "New variable value: " & NewTopicValue)
                        If NewValueRequiresUpdating Then
                            WriteLogDebug(1, "    Updating re-use topics.")
                            WriteLogDebug(1, "    Before Update:" & ThisVar.Value)
                            AssignAutoEmedVar.Value = NewTopicValue
                            WriteLogDebug(1, "     After Update:" & AssignAutoEmedVar.Value)
                            oVariableService.Assign(AssignAutoEmedVar)
                        Else
                            WriteLogDebug(1, "    Find topic is not used. Not updating re-use topics.")
                        End If
                    Else
                        WriteLogDebug(1, "    Topic does not have any re-use topics.")
                    End If
                Next

            Else
                WriteLogDebug(1, "No objects updated.")
            End If

            ' Finished is logged and the close button enabled whether the dialog was accepted or
            ' cancelled; this command ends without a closing message box.
            WriteLogDebug(1, "Finished.")
            ProgressForm.Refresh()
            ProgressForm.btnClose.Enabled = True

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region

#Region "Update Topic Text"
    ''' <summary>
    ''' Sets new text for topics listed in the dialog, one "ID&lt;tab&gt;text" row each. For each
    ''' valid row, the topic body is passed through TopicsXML.UpdateTopicText and saved, and then
    ''' the print, help and web headings and the object description are set to the same text. Each
    ''' row runs in its own Try, so a failing row is logged and the next row still runs. Rows
    ''' without exactly one tab are logged as invalid.
    ''' </summary>
    Private Sub UpdateTopicText(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oLibraryService As API.Services.Library = oContext.GetServiceInstance(Of API.Services.Library)()
            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oTopicService As Topic = oContext.GetServiceInstance(Of Topic)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Update Topic Text...")

            ' The find-and-replace dialog is reused here, with a different title and instructions.
            Dim TopicInfoForm As New frmFindAndReplaceAutoEmbedTopics()
            TopicInfoForm.Text = "Update Topic Text"
            TopicInfoForm.txtInstructions.Text = "Topic ID [tab] Topic Text"
            If TopicInfoForm.ShowDialog() = DialogResult.OK Then

                Dim rows() As String = TopicInfoForm.txtReplaceObjects.Text.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                WriteLogDebug(1, "Number of rows: " & rows.Count)
                Dim CountTopics As Integer = 0
                For Each row In rows
                    ' Chr(9) is the tab character. A row such as "1234<tab>New title" gives ID
                    ' 1234 and the text New title; text containing a further tab gives three
                    ' fields and the row is rejected.
                    Dim Line() As String = row.Split(Chr(9))
                    If Line.Count = 2 Then
                        Dim TopicID As String = Line(0)
                        Dim TopicText As String = Line(1)

                        WriteLogDebug(1, "Topic ID: " & TopicID)
                        WriteLogDebug(1, "          " & TopicText)
                        Try
                            Dim oTopicObjBrief As API.Dto.ObjectBrief
                            Dim oTopic As Dto.Topic
                            Dim TopicXML As String
                            Dim TopicUpdated As Boolean
                            ' The row's ID text is passed straight to these calls, and any error
                            ' they raise lands in the row's Catch.
                            oTopicObjBrief = oObjectService.GetObjectBrief(TopicID)
                            oTopic = oTopicService.Get(TopicID)
                            TopicXML = oTopicService.GetTopicTextXml(TopicID)
                            WriteLogDebug(1, "    Before: " & TopicXML)
                            TopicsXML.UpdateTopicText(TopicXML, TopicText, TopicUpdated)
                            WriteLogDebug(1, "     After: " & TopicXML)
                            ' Saves happen in the order text, headings, description. An error part
                            ' way leaves the earlier saves in place and the row uncounted.
                            oTopicService.SaveTopicTextFromXml(TopicID, TopicXML)
                            oTopic.PrintHeading = TopicText
                            oTopic.HelpHeading = TopicText
                            oTopic.WebHeading = TopicText
                            oTopicService.Update(oTopic)
                            oTopicObjBrief.Description = TopicText
                            oObjectService.UpdateObjectBrief(oTopicObjBrief)
                            ' Only rows whose topic was saved are counted.
                            CountTopics = CountTopics + 1
                        Catch ex As Exception
                            WriteLogDebug(1, "ERROR: Could not update topic: " & TopicID)
                        End Try


                    Else
                        WriteLogDebug(1, "WARNING: Invalid line: " & row)
                    End If
                Next
                WriteLogDebug(1, "Number of topics updated: " & CountTopics)
            Else
                WriteLogDebug(1, "No objects updated.")
            End If

            WriteLogDebug(1, "Finished.")
            ProgressForm.Refresh()
            ProgressForm.btnClose.Enabled = True

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            oLoginService.Logout()
        End Try
    End Sub
#End Region

#Region "Update Hyperlinks"
    ''' <summary>
    ''' Repoints hyperlinks listed as "ID&lt;tab&gt;URL" rows. A link is changed only when it has
    ''' exactly one parent object: its description and every web target's description become that
    ''' parent's description, and every web target gets the new URL. Links with no web targets are
    ''' warned about and left alone. Links with zero parents, or more than one, are logged as not
    ''' updated.
    ''' </summary>
    Private Sub UpdateHyperlinks(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oLibraryService As API.Services.Library = oContext.GetServiceInstance(Of API.Services.Library)()
            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            ' The hyperlink service reads and writes the link together with its web targets.
            Dim oHyperlinkService As Hyperlink = oContext.GetServiceInstance(Of Hyperlink)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp
            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                Exit Sub
            End If

            If My.Settings.ClearLogFile Then ClearLog()

            ProgressForm.Show()

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Update Topic Text...")

            Dim TopicInfoForm As New frmFindAndReplaceAutoEmbedTopics()
            TopicInfoForm.Text = "Update Hyperlinks"
            TopicInfoForm.txtInstructions.Text = "Hyperlink ID [tab] URL"

            If TopicInfoForm.ShowDialog() = DialogResult.OK Then

                Dim rows() As String = TopicInfoForm.txtReplaceObjects.Text.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                WriteLogDebug(1, "Number of rows: " & rows.Count)
                Dim CountTopics As Integer = 0
                For Each row In rows
                    Dim Line() As String = row.Split(Chr(9))
                    Dim HyperlinkURL As String
                    If Line.Count = 2 Then
                        Dim HyperlinkID As String = Line(0)
                        HyperlinkURL = Line(1)
                        WriteLogDebug(1, "Hyperlink ID: " & HyperlinkID)
                        WriteLogDebug(1, "              " & HyperlinkURL)
                        Try

                            Dim oHyperlinkObjBrief As API.Dto.ObjectBrief
                            Dim oHyperlink As Dto.Hyperlink
                            Dim ParentTopicsBrief As List(Of Dto.ObjectBrief)
                            oHyperlinkObjBrief = oObjectService.GetObjectBrief(HyperlinkID)
                            oHyperlink = oHyperlinkService.Get(HyperlinkID)
                            ' The parents are the objects related to the link through the Parents
                            ' relationship; only a count of exactly one leads to an update.
                            ParentTopicsBrief = oObjectService.GetRelated(HyperlinkID, API.Dto.ObjectRelationship.Parents)
                            WriteLogDebug(1, "             Number of Topics: " & ParentTopicsBrief.Count)
                            If ParentTopicsBrief.Count = 1 Then
                                ' The parent's description is read fresh by its ID and becomes the
                                ' link's new name.
                                Dim NewLinkName As String = oObjectService.GetObjectBrief(ParentTopicsBrief(0).ObjectId).Description
                                oHyperlinkObjBrief.Description = NewLinkName

                                Dim oHyperlinkWebTargets As List(Of Dto.HyperlinkWebTarget) = oHyperlink.WebTargets
                                ' A link without web targets is warned about, not saved and not
                                ' counted.
                                If oHyperlinkWebTargets.Count < 1 Then
                                    WriteLogDebug(1, "WARNING: No URLs in link")
                                Else

                                    If oHyperlinkWebTargets.Count > 1 Then
                                        WriteLogDebug(1, "WARNING: More than 1 URL in link")
                                    End If


                                    ' When there are several targets, each gets the same URL and
                                    ' name, after the warning above.
                                    For Each oHyperlinkWebTarget In oHyperlinkWebTargets
                                        oHyperlinkWebTarget.Description = NewLinkName
                                        oHyperlinkWebTarget.Url = HyperlinkURL
                                    Next

                                    ' The link and its brief are saved only after the targets are
                                    ' set. Both saves sit inside the row's Try, so a failure logs
                                    ' the ID and moves on to the next row.
                                    oHyperlinkService.Update(oHyperlink)
                                    oObjectService.UpdateObjectBrief(oHyperlinkObjBrief)
                                    ' Status lines are written as the result text, a tab, and then
                                    ' the hyperlink ID.
                                    WriteLogNoTime("Link Updated" & vbTab & HyperlinkID)
                                    ' Only links that were saved are counted.
                                    CountTopics = CountTopics + 1
                                End If
                            Else
                                WriteLogNoTime("Link Not Updated" & vbTab & HyperlinkID)
                            End If

                        Catch ex As Exception
                            WriteLogDebug(1, "ERROR: Could not update topic: " & HyperlinkID)
                        End Try
                    Else
                        WriteLogDebug(1, "WARNING: Invalid line: " & row)
                    End If
                Next
                WriteLogDebug(1, "Number of topics updated: " & CountTopics)
            Else
                WriteLogDebug(1, "No objects updated.")
            End If

            WriteLogDebug(1, "Finished.")
            ProgressForm.Refresh()
            ProgressForm.btnClose.Enabled = True

        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally

            oLoginService.Logout()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the single assignment of VariableID to ObjectID, or Nothing if the service call
    ''' throws for any reason, so callers must check for Nothing.
    ''' </summary>
    Public Function GetVariableAssignments(ByRef variableService As Variable, ByVal ObjectID As Integer, ByVal VariableID As Integer) As AuthorIT.API.Dto.VariableAssignment

        Try
            ' Get the assignments list
            Return variableService.GetAssignment(ObjectID, VariableID)
        Catch e As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Fills three lookups from every library variable that is not a variant-criteria entry: the
    ''' variables by ID, their names by ID, and their names by ID with file-object variables left
    ''' out. Only LibraryVariables is cleared first. The two name dictionaries must arrive empty,
    ''' because Dictionary.Add throws on an ID that is already present.
    ''' </summary>
    Public Sub GetLibraryVariables(ByRef variableService As Variable, ByRef LibraryVariables As Dictionary(Of Integer, Dto.Variable), ByRef LibraryVariablesList As Dictionary(Of Integer, String), ByRef LibraryVariablesExlFileObjectsList As Dictionary(Of Integer, String))

        WriteLogDebug(2, "Getting all variables...")
        Dim Variables As List(Of Dto.Variable) = variableService.GetAll()

        LibraryVariables.Clear()

        For Each ThisVariable In Variables
            'Only add parent variables
            If Not ThisVariable.IsVariantCriteria Then
                WriteLogDebug(2, "Adding variable: " & ThisVariable.Name)
                LibraryVariables.Add(ThisVariable.VariableId, ThisVariable)
                LibraryVariablesList.Add(ThisVariable.VariableId, ThisVariable.Name)
                If ThisVariable.VariableType <> Dto.VariableType.FileObject Then
                    LibraryVariablesExlFileObjectsList.Add(ThisVariable.VariableId, ThisVariable.Name)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the favourites window from the toolbar. The window is created once and kept in
    ''' FavouritesForm. On each click it is handed the proxy, the library configuration, the login
    ''' response, the credentials, the trial flag and the library name, and is then shown, set to
    ''' Normal state and brought to the front. The progress form is shown only on a failure path, so
    ''' the user can read the error and close it.
    ''' </summary>
    Private Sub InsertFavouriteObject(ByVal sender As Object, ByVal e As AuthoritEventArgs)

        Dim libraryAlias As String = "MainLibrary"
        Dim oLibraryConfig As API.Configuration.LibraryConfigurationList = New API.Configuration.LibraryConfigurationList(CreateLibraryConfig(libraryAlias, e))
        Dim oContext As API.ApplicationContext = New API.ApplicationContext(oLibraryConfig)
        Dim oLoginService As API.Services.Authentication = oContext.GetServiceInstance(Of API.Services.Authentication)()

        Try
            If My.Settings.DebugLevel <> "" Then Logs.DEBUG_LEVEL = My.Settings.DebugLevel
            'Setup service instance.
            Dim oResponse As Dto.LoginResponse = oLoginService.Login(libraryAlias, e.Username, e.Password)
            If oResponse.Result <> API.Dto.LoginResult.Success Then
                MsgBox("Cannot connect: " & oResponse.ToString, MsgBoxStyle.Exclamation, "Plugin Error")
                Exit Sub
            End If

            Dim oObjectService As ObjectCommon = oContext.GetServiceInstance(Of ObjectCommon)()
            Dim oLibraryService As Library = oContext.GetServiceInstance(Of Library)()

            ProgressForm = New frmProgress
            HelpForm = New frmHelp

            If SetLogFile("aitextrapi_reuse.log") = False Then
                MsgBox("Could not create log file.", vbExclamation, "Plugin Error")
                ProgressForm.Show()
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            If FavouritesForm Is Nothing Then
                Logs.WriteLogDebug(1, "Initialising Favourites form")
                FavouritesForm = New frmFavourites()
                ' The log is cleared only when the window is first created, so later clicks add to
                ' the same log.
                If My.Settings.ClearLogFile Then ClearLog()
            End If

            If LogPluginInformation() = False Then
                MsgBox("ERROR: Plug-in checks failed. ", vbExclamation, sysvars.APP_NAME)
                ProgressForm.Show()
                ProgressForm.btnClose.Enabled = True
                Exit Sub
            End If

            ApplicationLicence = New Licence(My.Settings.Key, GetLicenceFolder(oContext))

            If Not CheckLicence(oContext, ApplicationLicence) Then
                WriteLogDebug(1, "ERROR: Invalid Licence")
                MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)
                ProgressForm.Show()
                ProgressForm.btnClose.Enabled = True
                Return
            End If

            WriteLogDebug(1, "Starting Favourties...")

            'Get the current library name
            Dim LibraryInformation As Dto.LibraryInformation = oLibraryService.GetInformation()
            ' The library name is read from this session and passed to the window with the other
            ' details.
            WriteLogDebug(1, "Library Name: " & LibraryInformation.Name)

            With FavouritesForm
                ._proxy = _proxy
                .libraryConfigList = oLibraryConfig
                .response = oResponse
                .Username = e.Username
                .Password = e.Password
                .IsTrial = ApplicationLicence.IsTrial
                .LibraryName = LibraryInformation.Name
            End With

            ' Display the form.
            FavouritesForm.Show()
            FavouritesForm.WindowState = FormWindowState.Normal
            FavouritesForm.BringToFront()


        Catch ex As Exception
            MsgBox("Plugin error: " & ex.Message, MsgBoxStyle.Exclamation, sysvars.APP_NAME)
        Finally
            ' The window is modeless, so this logout runs while it stays open with the details
            ' handed to it above.
            oLoginService.Logout()
        End Try
    End Sub

End Class
