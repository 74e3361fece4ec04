Imports AuthorIT.API
Imports AuthorIT.API.Configuration
Imports AuthorIT.Extensibility

''' <summary>
''' What the tests share: a library file each test writes for itself, a logged-in context on it, and
''' an answer to each dialog that the code under test opens.
''' </summary>
Public Module TestLibrary

    ''' <summary>
    ''' Writes a small library (topics 101 and 102, the AutoEmbedTopics variable, styles) with the
    ''' objects, variables and assignments given as JSON list items, and returns its path.
    ''' AutoEmbedVariable replaces the AutoEmbedTopics variable ("" leaves it out).
    ''' </summary>
    Public Function WriteLibrary(Optional ByVal Objects As String = "", Optional ByVal Variables As String = "", Optional ByVal Assignments As String = "",
                                 Optional ByVal AutoEmbedVariable As String = "{'VariableId':1,'Name':'AutoEmbedTopics','VariableType':'Text'}") As String
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath(), "reuse-tests-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Dim Path = IO.Path.Combine(Folder, "library.json")
        Dim Json = "{'Name':'Test Library','CompanyName':'Test Company','Users':['admin']," &
            "'ParagraphStyles':[{'Id':1,'Description':'Body'},{'Id':2,'Description':'Heading'}]," &
            "'CharacterStyles':[{'Id':11,'Description':'Code'}],'DefaultParagraphStyle':1," &
            "'Objects':[{'ObjectId':101,'ObjectType':'Topic','Description':'First','Text':'<Text><p id=\""2\"">First text</p></Text>'}," &
            "{'ObjectId':102,'ObjectType':'Topic','Description':'Second','Text':'<Text><p id=\""1\"">Second text</p></Text>'}" & If(Objects = "", "", "," & Objects) & "]," &
            "'Variables':[" & String.Join(",", {AutoEmbedVariable, Variables}.Where(Function(v) v <> "")) & "]," &
            "'Assignments':[" & Assignments & "]}"
        IO.File.WriteAllText(Path, Json.Replace("'", """"))
        Return Path
    End Function

    ''' <summary>
    ''' A topic as a JSON list item for WriteLibrary. Text is the topic's XML as the plug-in writes
    ''' it, with double quotes and no apostrophes.
    ''' </summary>
    Public Function TopicJson(ByVal Id As Integer, ByVal Description As String, ByVal Text As String, Optional ByVal VariantParentId As Integer = 0) As String
        Return "{'ObjectId':" & Id & ",'ObjectType':'Topic','Description':'" & Description & "','VariantParentId':" & VariantParentId &
            ",'Text':'" & Text.Replace("""", "\""") & "'}"
    End Function

    ''' <summary>
    ''' The topic's AutoEmbedTopics list (variable 1) as a JSON list item for WriteLibrary.
    ''' </summary>
    Public Function AutoEmbedJson(ByVal ObjectId As Integer, ByVal Value As String) As String
        Return "{'VariableId':1,'ObjectId':" & ObjectId & ",'Value':'" & Value & "'}"
    End Function

    ''' <summary>
    ''' A service of a session logged in to the library, as the command hands on after its checks.
    ''' </summary>
    Public Function Service(Of T As {Services.ServiceBase, New})(ByVal Path As String) As T
        Return LoggedIn(Path).GetServiceInstance(Of T)()
    End Function

    ''' <summary>
    ''' The topic's text as the library file holds it now.
    ''' </summary>
    Public Function StoredText(ByVal Path As String, ByVal Id As Integer) As String
        Return Service(Of Services.Topic)(Path).GetTopicTextXml(Id)
    End Function

    Public Function Configs(ByVal Path As String) As LibraryConfigurationList
        Return New LibraryConfigurationList(New JetLibraryConfiguration("MainLibrary", Path))
    End Function

    ''' <summary>
    ''' A context logged in to the library, as each command makes one.
    ''' </summary>
    Public Function LoggedIn(ByVal Path As String) As ApplicationContext
        Dim Context As New ApplicationContext(Configs(Path))
        Context.GetServiceInstance(Of Services.Authentication)().Login("MainLibrary", "admin", "")
        Return Context
    End Function

    Public Function Args(ByVal Path As String, ParamArray Selected As Integer()) As AuthoritEventArgs
        Dim e As New AuthoritEventArgs With {.LibraryPath = Path, .Username = "admin", .Password = ""}
        e.SelectedObjectIDs.AddRange(Selected)
        Return e
    End Function

    ''' <summary>
    ''' Answers the dialogs that open while Action runs, in order: each answer is called with the
    ''' open modal form (a message box or one of the plug-in's dialogs) and closes it. Returns the
    ''' titles and texts of the forms answered, a message box's message last.
    ''' </summary>
    Public Function Answering(ByVal Action As Action, ParamArray Answers As Action(Of Form)()) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Pending As New Queue(Of Action(Of Form))(Answers)
        Dim Ticker As New Timer With {.Interval = 100}
        AddHandler Ticker.Tick, Sub()
                                    Dim Dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                    If Dialog Is Nothing Then Return
                                    ' Mono's message box keeps its text in a private field; its controls are the buttons.
                                    Dim Message = Dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    Seen.Add(Dialog.Text & ": " & String.Join(" ", Dialog.Controls.Cast(Of Control)().Select(Function(c) c.Text)) &
                                             If(Message Is Nothing, "", " " & CStr(Message.GetValue(Dialog))))
                                    If Pending.Count > 0 Then
                                        Pending.Dequeue()(Dialog)
                                    Else
                                        Dialog.DialogResult = DialogResult.Cancel
                                    End If
                                End Sub
        Ticker.Start()
        Try
            Action()
        Finally
            Ticker.Stop()
        End Try
        Return Seen
    End Function

    Public Function Reply(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = Result
    End Function

End Module

''' <summary>
''' Starts each test with the log in a scratch folder and a new progress window, as a command does
''' before its checks.
''' </summary>
Public MustInherit Class PluginTest
    Protected ReadOnly LogFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "reuse-logs-" & Guid.NewGuid.ToString("N"))

    Protected Sub New()
        IO.Directory.CreateDirectory(LogFolder)
        Logs.DEBUG_LEVEL = 1
        General.ProgressForm = New frmProgress
        PointLog()
    End Sub

    Private Sub PointLog()
        aitextraspi_reuse.My.MySettings.Default.LogFileFolderV2 = LogFolder
        General.SetLogFile("aitextrapi_reuse.log")
    End Sub

    ''' <summary>
    ''' The plug-in, for the methods its commands call after their checks. Its constructor renames
    ''' the log and may reload the settings, so the log is pointed back at the scratch folder.
    ''' </summary>
    Protected Function NewPlugin() As aitextrapi_reuse
        Dim Plugin As New aitextrapi_reuse(New AitApplicationProxy())
        PointLog()
        Return Plugin
    End Function
End Class
